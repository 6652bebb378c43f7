<?xml version="1.0" encoding="utf-8"?>
<!-- 标准试卷（TestPaper，3.x）在浏览器中的样子：标题、总分、各大题及其试题；选项按 key 编号。 -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" />
  <xsl:template match="/paper">
    <html>
      <head><meta http-equiv="Content-Type" content="text/html; charset=utf-8" /><title><xsl:value-of select="title" /></title></head>
      <body>
        <h2 style="text-align:center"><xsl:value-of select="title" /></h2>
        <p style="text-align:center">总分：<xsl:value-of select="fullScore" /></p>
        <xsl:apply-templates select="text" />
        <xsl:apply-templates select="main/theme" />
      </body>
    </html>
  </xsl:template>
  <xsl:template match="theme">
    <div class="theme">
      <h3><xsl:number count="theme" format="1. " /><xsl:value-of select="@explication" /></h3>
      <xsl:apply-templates select="text | test | ranTest | theme" />
    </div>
  </xsl:template>
  <xsl:template match="test">
    <div class="test">
      <p><xsl:number count="test" format="1. " />（<xsl:value-of select="@score" /> 分）<xsl:apply-templates select="text" mode="inline" /></p>
      <xsl:for-each select="choice"><div><xsl:value-of select="translate(@key, 'abcdefghijklmnopqrstuvwxyz', 'ABCDEFGHIJKLMNOPQRSTUVWXYZ')" />. <xsl:call-template name="rich" /></div></xsl:for-each>
    </div>
  </xsl:template>
  <xsl:template match="ranTest">
    <p class="ranTest">（从题库随机抽取 <xsl:value-of select="@total" /> 道，每道 <xsl:value-of select="@scoreForEach" /> 分）</p>
  </xsl:template>
  <xsl:template match="text"><div class="text"><xsl:call-template name="rich" /></div></xsl:template>
  <xsl:template match="text" mode="inline"><xsl:call-template name="rich" /></xsl:template>
  <!-- plain="0" 的文字是 HTML -->
  <xsl:template name="rich">
    <xsl:choose>
      <xsl:when test="@plain = '0' or ../@plain = '0'"><xsl:value-of select="." disable-output-escaping="yes" /></xsl:when>
      <xsl:otherwise><xsl:value-of select="." /></xsl:otherwise>
    </xsl:choose>
  </xsl:template>
</xsl:stylesheet>
