<%@ Page Language="C#" Inherits="WebExam.Web.Toolbar" %>
<!DOCTYPE html>
<html>
<head>
    <meta http-equiv="Content-Type" content="text/html; charset=utf-8" />
    <title>菜单</title>
    <link href="/css/site.css" rel="stylesheet" type="text/css" />
</head>
<body>
    <ul>
        <li><a href="secure/assignment.aspx" target="main">我的工作</a></li>
        <li><a href="Index.aspx" target="main">首页</a></li>
        <li><a href="department/manage/DepartmentManagePage.aspx" target="main">部门与用户</a></li>
        <li><a href="secure/storage/SubjectTreePage.aspx" target="main">科目管理</a></li>
        <li><a href="secure/storage/storeTree.htm" target="main">题库</a></li>
        <li><a href="secure/exam/editpaper/paperTree.htm" target="main">我的试卷</a></li>
        <li><a href="secure/exam/manageexam/endexam.aspx" target="main">已结束的考试</a></li>
        <li><a href="secure/exam/score/admscore.aspx" target="main">考试成绩管理</a></li>
        <li><a href="secure/onlysystem/cache.aspx" target="main">树菜单缓存</a></li>
        <li><a href="cms/admin/editMyCatalog.aspx" target="main">我的栏目</a></li>
        <li><a href="cms/admin/myArticle.aspx" target="main">我的文章</a></li>
        <li><a href="cms/admin/myExercise.aspx" target="main">我的练习</a></li>
        <li><a href="cms/admin/checkupCMS.aspx" target="main">内容审核</a></li>
        <li><a href="news/admin/mynews.aspx" target="main">我的新闻</a></li>
        <li><a href="secure/serverFiles/getFiles.aspx?path=1" target="main">服务器文件</a></li>
        <li><a href="secure/multimedia/uploadzip.aspx" target="main">上传压缩包</a></li>
        <li><a href="secure/onlysystem/config.aspx" target="main">系统设置</a></li>
        <li><a href="secure/onlysystem/log.aspx" target="main">系统日志</a></li>
        <li><a href="secure/editselfinfo.aspx" target="main">个人资料</a></li>
        <li><a href="xgmm.aspx" target="main">修改密码</a></li>
        <li><a href="readme.htm" target="main">关于</a></li>
        <li><a href="logout.aspx" target="_top">退出</a></li>
    </ul>
</body>
</html>
