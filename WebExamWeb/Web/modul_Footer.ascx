<%@ Control Language="C#" Inherits="WebExam.Web.copyright" %>
<div class="footer">网络考试系统</div>
