<?xml version="1.0" encoding="utf-8"?>
<!-- Stand-in for the host's HTML report stylesheet HTML_QDART_Combined_2020.xsl (in the host's
     Databases folder), which 005's on-device file manager applies to each result XML it downloads
     while "Generate HTML" is ticked. It turns any XML into a plain HTML page: the root element's
     name as title, then each element as a table of its attributes, its text and its child
     elements, a child with nothing inside but text shown as a name and value row. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" indent="yes" encoding="utf-8" />

  <xsl:template match="/">
    <html>
      <head>
        <title><xsl:value-of select="name(*)" /></title>
        <style>table { border-collapse: collapse; margin: 2px 0 } th, td { border: 1px solid #999; padding: 2px 6px; text-align: left; vertical-align: top }</style>
      </head>
      <body>
        <h1><xsl:value-of select="name(*)" /></h1>
        <xsl:apply-templates select="*" />
      </body>
    </html>
  </xsl:template>

  <xsl:template match="*">
    <table>
      <tr><th colspan="2"><xsl:value-of select="name()" /></th></tr>
      <xsl:for-each select="@*">
        <tr><td><xsl:value-of select="name()" /></td><td><xsl:value-of select="." /></td></tr>
      </xsl:for-each>
      <xsl:for-each select="text()[normalize-space()]">
        <tr><td colspan="2"><xsl:value-of select="." /></td></tr>
      </xsl:for-each>
      <xsl:for-each select="*">
        <tr>
          <xsl:choose>
            <xsl:when test="* or @*"><td colspan="2"><xsl:apply-templates select="." /></td></xsl:when>
            <xsl:otherwise><td><xsl:value-of select="name()" /></td><td><xsl:value-of select="." /></td></xsl:otherwise>
          </xsl:choose>
        </tr>
      </xsl:for-each>
    </table>
  </xsl:template>
</xsl:stylesheet>
