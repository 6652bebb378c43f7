<%@ Page Language="C#" Inherits="WebExam.Web.gradexml" %>
