<?xml version="1.0" encoding="utf-8"?>
<!-- 编辑整页试卷（loadpaper.aspx?edit=1）：同查看的样子。 -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:import href="../test/paper.xslt" />
</xsl:stylesheet>
