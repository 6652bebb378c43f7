<%@ Page Language="C#" Inherits="WebExam.Web.groupmem" %>
