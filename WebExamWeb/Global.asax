<%@ Application ClassName="WebExamApplication" Inherits="ASP.global_asax" Language="C#" %>
