<?xml version="1.0"?>
<!-- Stands in for Silverlight's markup compiler: writes the partial class of a .xaml file. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform" xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml">
  <xsl:output method="text" />
  <xsl:param name="Uri" />
  <xsl:template match="/*">
    <xsl:text>Partial Public Class </xsl:text><xsl:value-of select="@x:Class" />
    <xsl:for-each select="//*[@x:Name]">
      <xsl:text>&#10;    Friend WithEvents </xsl:text><xsl:value-of select="@x:Name" />
      <xsl:text> As System.Windows.Controls.</xsl:text><xsl:value-of select="local-name()" />
    </xsl:for-each>
    <xsl:text>&#10;    Public Sub InitializeComponent()&#10;        System.Windows.Application.LoadComponent(Me, New System.Uri("</xsl:text>
    <xsl:value-of select="$Uri" /><xsl:text>", System.UriKind.Relative))</xsl:text>
    <xsl:for-each select="//*[@x:Name]">
      <xsl:text>&#10;        Me.</xsl:text><xsl:value-of select="@x:Name" /><xsl:text> = CType(Me.FindName("</xsl:text><xsl:value-of select="@x:Name" />
      <xsl:text>"), System.Windows.Controls.</xsl:text><xsl:value-of select="local-name()" /><xsl:text>)</xsl:text>
    </xsl:for-each>
    <xsl:text>&#10;    End Sub&#10;End Class&#10;</xsl:text>
  </xsl:template>
</xsl:stylesheet>
