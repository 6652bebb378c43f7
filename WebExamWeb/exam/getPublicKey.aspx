<%@ Page Language="C#" Inherits="WebExam.Web.getPublicKey" %>
