<?xml version="1.0" encoding="utf-8"?>
<!-- 编辑整页试卷（loadpaper.aspx?edit=1）：同查看的样子，加上编辑正文与保存的控件（/paperStyle/edit.js）。 -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:import href="../test/paper.xslt" />
  <xsl:template match="/paper">
    <html>
      <head>
        <meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title><xsl:value-of select="title" /></title>
        <script type="text/javascript" src="/paperStyle/edit.js"></script>
      </head>
      <body style="position:relative">
        <p>
          <a href="javascript:editText('', '')">编辑正文</a> |
          <a href="javascript:paperEdit({{op: 'save'}})">保存</a> |
          <a href="javascript:openWin('loadpaper.aspx?paperid=' + paperid)">查看</a>
        </p>
        <xsl:apply-templates select="." mode="body" />
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
