<?xml version="1.0" encoding="utf-8"?>
<!-- The report tree (ReportTree / Root / Folder / Report) as nested lists; a report links to its loading. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" />
  <xsl:template match="/">
    <ul class="ReportTree"><xsl:apply-templates select="//Root | /Folder" /></ul>
  </xsl:template>
  <xsl:template match="Root | Folder">
    <li class="Folder" id="{@ID}"><xsl:value-of select="@Name" />
      <ul><xsl:apply-templates select="Folder | Report" /></ul>
    </li>
  </xsl:template>
  <xsl:template match="Report">
    <li class="Report" id="{@ID}"><a href="empty.aspx?LoadReport={@ID}"><xsl:value-of select="@Name" /></a></li>
  </xsl:template>
</xsl:stylesheet>
