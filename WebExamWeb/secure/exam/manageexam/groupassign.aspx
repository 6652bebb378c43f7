<%@ Page Language="C#" Inherits="WebExam.Web.groupassign" %>
