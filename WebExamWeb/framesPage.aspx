<%@ Page Language="C#" Inherits="WebExam.Web.framesPage" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>网络考试系统</title>
</head>
<frameset cols="180,*">
    <frame name="menu" src="toolbar.aspx" />
    <frame name="main" src="secure/assignment.aspx" />
</frameset>
</html>
