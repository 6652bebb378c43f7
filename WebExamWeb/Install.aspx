<%@ Page Language="C#" Inherits="WebExam.Install.Install" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>安装 - 网络考试系统</title>
</head>
<body>
    <p>安装完成。请以 system 登录：<a href="secure/logon.aspx">登录</a></p>
</body>
</html>
