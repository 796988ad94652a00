<?xml version="1.0" encoding="utf-8"?>
<!-- 解答手順の画面: DataSetUtility.NewAnswerDataSet の XML (Test, Question, QuestionTask) から
     問題ごとに課題文と解答手順 (QuestionTask.AnswerMethod) を出力する。課題文と手順は HTML の断片。 -->
<xsl:stylesheet version="1.0" xmlns:xsl="http://www.w3.org/1999/XSL/Transform">
  <xsl:output method="html" encoding="utf-8" indent="yes"/>
  <xsl:key name="tasks" match="QuestionTask" use="QuestionId"/>
  <xsl:key name="test" match="Test" use="TestId"/>
  <xsl:template match="/MosDataSet">
    <html>
      <head>
        <meta http-equiv="Content-Type" content="text/html; charset=utf-8"/>
        <title>解答手順</title>
        <style type="text/css">
          body { font-family: "メイリオ", sans-serif; font-size: 10pt; margin: 8px; }
          h1 { font-size: 12pt; border-bottom: 2px solid #87b0b8; }
          h2 { font-size: 11pt; background-color: #d8e8eb; padding: 2px 4px; }
          .label { font-weight: bold; margin-top: 6px; }
          .task, .method { margin: 2px 0 8px 12px; }
        </style>
      </head>
      <body>
        <xsl:for-each select="Question">
          <xsl:sort select="TestId" data-type="number"/>
          <xsl:sort select="Number" data-type="number"/>
          <h1><xsl:value-of select="key('test', TestId)/Name"/>　問題 <xsl:value-of select="Number"/></h1>
          <xsl:for-each select="key('tasks', QuestionId)">
            <xsl:sort select="Number" data-type="number"/>
            <h2><xsl:value-of select="TargetName"/></h2>
            <div class="label">課題</div>
            <div class="task"><xsl:value-of select="Contents" disable-output-escaping="yes"/></div>
            <div class="label">解答手順</div>
            <div class="method">
              <xsl:choose>
                <xsl:when test="string(AnswerMethod)">
                  <xsl:value-of select="AnswerMethod" disable-output-escaping="yes"/>
                </xsl:when>
                <xsl:otherwise>課題文の指示どおりに操作し、結果を保存してから [採点] をクリックします。</xsl:otherwise>
              </xsl:choose>
            </div>
          </xsl:for-each>
        </xsl:for-each>
      </body>
    </html>
  </xsl:template>
</xsl:stylesheet>
