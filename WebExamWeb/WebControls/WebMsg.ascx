<%@ Control Language="C#" Inherits="WebExam.WebControls.WebMsg" %>
