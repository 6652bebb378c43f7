<?xml version="1.0" encoding="utf-8"?>
<!-- 编辑试卷（loadpaper.aspx?edit=1）：同查看的样子，页首加上编辑用的窗口（答案、注释、文字、随机抽题、从题库添加）。 -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:import href="../test/paper.xslt" />
  <xsl:template match="/paper">
    <html>
      <head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title><xsl:value-of select="title" /></title></head>
      <body>
        <script type="text/javascript">
          var paperid = (/[?&amp;]paperid=([^&amp;]*)/.exec(location.search) || [])[1];
          function openWin(url) { window.open('/secure/exam/editpaper/' + url, '_blank'); }
        </script>
        <p>
          <a href="javascript:openWin('loadpaperkey.aspx?paperid=' + paperid)">答案</a> |
          <a href="javascript:openWin('loadpaper.2.aspx?paperid=' + paperid)">注释</a> |
          <a href="javascript:openWin('keypaper2.aspx')">编辑答案</a> |
          <a href="javascript:openWin('editpaper2.aspx')">编辑文字</a> |
          <a href="javascript:openWin('addFromStore.aspx')">从题库添加</a> |
          <a href="javascript:openWin('loadpaper.aspx?paperid=' + paperid)">查看</a>
        </p>
        <h2 style="text-align:center"><xsl:value-of select="title" /></h2>
        <p style="text-align:center">总分：<xsl:value-of select="fullScore" /></p>
        <xsl:apply-templates select="text" />
        <xsl:apply-templates select="main/theme" />
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
