<?xml version="1.0" encoding="utf-8"?>
<!-- 整页试卷（WholePaper）在浏览器中的样子：标题、总分、正文，以及按位置摆放的各个浮动项。 -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" />
  <xsl:template match="/paper">
    <html>
      <head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title><xsl:value-of select="title" /></title></head>
      <body style="position:relative">
        <xsl:apply-templates select="." mode="body" />
      </body>
    </html>
  </xsl:template>
  <xsl:template match="paper" mode="body">
    <h2 style="text-align:center"><xsl:value-of select="title" /></h2>
    <p style="text-align:center">总分：<xsl:value-of select="fullScore" /></p>
    <div><xsl:value-of select="main/text" disable-output-escaping="yes" /></div>
    <xsl:for-each select="floats/float">
      <div style="position:absolute;left:{@left}px;top:{@top}px"><xsl:value-of select="." /></div>
    </xsl:for-each>
  </xsl:template>
</xsl:stylesheet>
