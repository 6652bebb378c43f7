<%@ Page Language="C#" Inherits="WebExam.Web.loadexampaper" %>
