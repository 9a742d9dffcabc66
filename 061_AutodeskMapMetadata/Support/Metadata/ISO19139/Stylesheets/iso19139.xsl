<?xml version="1.0" encoding="utf-8"?>
<!-- Shows ISO 19139 metadata as an HTML outline: each element's name, its text when it has no child elements. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:template match="/">
    <html><body><xsl:apply-templates select="*"/></body></html>
  </xsl:template>
  <xsl:template match="*">
    <dl><dt><b><xsl:value-of select="local-name()"/></b></dt>
      <dd><xsl:choose><xsl:when test="*"><xsl:apply-templates select="*"/></xsl:when><xsl:otherwise><xsl:value-of select="."/></xsl:otherwise></xsl:choose></dd>
    </dl>
  </xsl:template>
</xsl:stylesheet>
