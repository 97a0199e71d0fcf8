<?xml version="1.0" encoding="utf-8"?>
<!-- The result preview (frmMain.dispWebBrowser): turns TransmitInfo.txt of an inspection result
     (受付点検結果, unpacked into TUUCHI\<到達番号>) into the page that is shown and saved as HTML.
     TransmitInfo holds the claim's record as the claims server keeps it, one element a field. -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes" />

  <xsl:template match="/TransmitInfo">
    <html>
      <head>
        <title>受付点検結果 <xsl:value-of select="toutatsuBangou" /></title>
      </head>
      <body>
        <h1>受付点検結果</h1>
        <table border="1" cellpadding="4" cellspacing="0">
          <tr><th>到達番号</th><td><xsl:value-of select="toutatsuBangou" /></td></tr>
          <tr>
            <th>到達日時</th>
            <td>
              <xsl:call-template name="nichiji"><xsl:with-param name="value" select="toutatsuNichiji" /></xsl:call-template>
            </td>
          </tr>
          <tr><th>事業所番号</th><td><xsl:value-of select="jigyoushoBangou" /></td></tr>
          <tr><th>都道府県コード</th><td><xsl:value-of select="todouhukenCode" /></td></tr>
          <tr>
            <th>請求年月</th>
            <td><xsl:value-of select="concat(substring(seikyuuNengetsu, 1, 4), '年', substring(seikyuuNengetsu, 5, 2), '月')" /></td>
          </tr>
          <tr><th>状態１</th><td><xsl:value-of select="concat(kihonStatusCode, ' ', kihonStatusMei)" /></td></tr>
          <tr><th>状態２</th><td><xsl:value-of select="concat(subStatusCode, ' ', subStatusMei)" /></td></tr>
          <tr>
            <th>点検結果</th>
            <td>
              <xsl:choose>
                <xsl:when test="string(errorMessageId)">
                  <xsl:value-of select="concat(errorMessageId, ' ', errorMessage)" />
                </xsl:when>
                <xsl:otherwise>エラーはありません。</xsl:otherwise>
              </xsl:choose>
            </td>
          </tr>
        </table>
      </body>
    </html>
  </xsl:template>

  <!-- yyyyMMddHHmmss as yyyy/MM/dd HH:mm:ss -->
  <xsl:template name="nichiji">
    <xsl:param name="value" />
    <xsl:value-of select="concat(substring($value, 1, 4), '/', substring($value, 5, 2), '/', substring($value, 7, 2), ' ',
                                 substring($value, 9, 2), ':', substring($value, 11, 2), ':', substring($value, 13, 2))" />
  </xsl:template>
</xsl:stylesheet>
