<%@ Page Language="C#" AutoEventWireup="false" Inherits="WebExam.Web.servertime" %>
