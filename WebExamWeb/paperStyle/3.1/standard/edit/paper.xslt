<?xml version="1.0" encoding="utf-8"?>
<!-- 编辑试卷（loadpaper.aspx?edit=1）：同查看的样子，加上编辑的控件（/paperStyle/edit.js）：加大题；各大题从题库添加、随机抽题、
     编辑文字、删除；各试题编辑文字、答案、删除；各随机抽题删除；保存。每次修改后显示保存了的试卷。 -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:import href="../test/paper.xslt" />
  <xsl:template match="/paper">
    <html>
      <head>
        <meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title><xsl:value-of select="title" /></title>
        <script type="text/javascript">var subjectId = '<xsl:value-of select="@subjectId" />';</script>
        <script type="text/javascript" src="/paperStyle/edit.js"></script>
      </head>
      <body>
        <p>
          <a href="javascript:openWin('loadpaperkey.aspx?paperid=' + paperid)">答案</a> |
          <a href="javascript:openWin('loadpaper.2.aspx?paperid=' + paperid)">注释</a> |
          <a href="javascript:editText('', '')">编辑试卷的文字</a> |
          <a href="javascript:paperEdit({{op: 'save'}})">保存</a> |
          <a href="javascript:openWin('loadpaper.aspx?paperid=' + paperid)">查看</a>
        </p>
        <xsl:call-template name="addTheme" />
        <h2 style="text-align:center"><xsl:value-of select="title" /></h2>
        <p style="text-align:center">总分：<xsl:value-of select="fullScore" /></p>
        <xsl:apply-templates select="text" />
        <xsl:apply-templates select="main/theme" />
      </body>
    </html>
  </xsl:template>
  <!-- 加大题（parent 为阅读题的编号时加在其中） -->
  <xsl:template name="addTheme">
    <xsl:param name="parent" />
    <p>加大题：<select id="newClass{$parent}"><option value="0">单选题</option><option value="1">多选题</option><option value="2">填空题</option>
      <option value="3">判断题</option><option value="4">问答题</option><option value="5">选择题</option>
      <xsl:if test="$parent = ''"><option value="8">阅读题</option></xsl:if></select>
      说明：<input id="newExplication{$parent}" /> <button type="button" onclick="addTheme('{$parent}')">加大题</button></p>
  </xsl:template>
  <xsl:template match="theme">
    <p style="background:#eee">
      <xsl:if test="@class &lt;= 5">
        <a href="javascript:addFromStore('{@id}', '{@class}')">从题库添加</a> |
        <a href="javascript:ranTest('{@id}', '{@class}')">随机抽题</a> |
      </xsl:if>
      <a href="javascript:editText('{@id}', '')">编辑文字</a> |
      <a href="javascript:removeItem('removeTheme', '{@id}', '')">删除大题</a>
    </p>
    <xsl:apply-imports />
    <xsl:if test="@class = 8"><xsl:call-template name="addTheme"><xsl:with-param name="parent" select="@id" /></xsl:call-template></xsl:if>
  </xsl:template>
  <xsl:template match="test">
    <xsl:apply-imports />
    <p>
      <xsl:if test="../@class != 5"><a href="javascript:editText('', '{@id}')">编辑文字</a> | </xsl:if>
      <a href="javascript:editKey('{@id}')">编辑答案</a> |
      <a href="javascript:removeItem('removeTest', '', '{@id}')">删除试题</a>
    </p>
  </xsl:template>
  <xsl:template match="ranTest">
    <xsl:apply-imports />
    <p><a href="javascript:removeItem('removeRanTest', '', '{@id}')">删除随机抽题</a></p>
  </xsl:template>
</xsl:stylesheet>
