' Checks that a workbook named 受注リスト.xlsx exists directly in the user's Personal (Documents)
' folder. On its first sheet, A1 to G1 must hold the seven expected headers, H1 must be empty, and
' each of those columns must have a width entry with no two neighbouring widths equal. VerifyInner
' runs the check through the Open XML helpers. GetCellValue turns a row and column into an A1
' address with GetColumnLetterFromNumber, finds the cell through GetCell and GetWorkSheetPart, and
' decodes shared strings. GetColumn looks up the width entry. On success the file is deleted, so a
' later run returns False unless the file exists again; SaveInner has nothing to save.
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports Microsoft.VisualBasic
Imports Zalrovan.Mos.Core
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports System.Text

Public Class Verifier3_20_01
    Inherits AbstractAccessVerifier

    ''' <summary>
    ''' Matched against FileInfo.Name with ordinal, case-sensitive Equals, so only this exact name
    ''' at the top level of the folder counts.
    ''' </summary>
    Private Const MeanFileName As String = "受注リスト.xlsx"

    Protected Overrides Sub SaveInner()

    End Sub

    ''' <summary>
    ''' Header texts expected in row 1, columns 1 to 7 (A1 to G1) in this order; the count also
    ''' fixes column 8 (H) as the one that must stay empty.
    ''' </summary>
    Private Shared ReadOnly MeanColumns As List(Of String) _
                             = New List(Of String)() From {"受注ID", "顧客名", "区分", "商品名", "単価", "数量", "金額"}
    Protected Overrides Function VerifyInner() As Boolean
        '受注一覧Bookの存在チェック
        Dim Di As New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Personal))
        ' EnumerateFiles without arguments lists only the folder's own files, not subfolders.
        Dim fi As FileInfo = Di.EnumerateFiles().FirstOrDefault(Function(f) MeanFileName.Equals(f.Name))
        If fi Is Nothing Then Return False

        ' Opened read-only; the Using block must end before fi.Delete below, since the package
        ' holds the file open while in use.
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(fi.FullName, False)
            'B1
            If Not String.IsNullOrEmpty(GetCellValue(doc, 0, 1, MeanColumns.Count + 1)) _
            Then
                ' GetCellValue(doc, 0, 1, 8) reads H1 on the first sheet; a cell absent from the
                ' file also yields an empty string, so only a non-empty H1 fails.
                Return False
            End If

            ' Starts at 0, so the first column fails here only if its width is 0; afterwards it
            ' holds the previous column's width.
            Dim preWidth As Double = 0
            For c As Integer = 1 To MeanColumns.Count
                'データ項目
                If Not MeanColumns(c - 1).Equals(GetCellValue(doc, 0, 1, c)) _
                Then
                    ' Header comparison is exact and case-sensitive; e.g. c = 3 requires C1 to
                    ' read 区分.
                    Return False
                End If
                'データ書式（幅）
                Dim col As Column = GetColumn(doc, 0, c)
                If col Is Nothing Then
                    ' A header column with no Column entry covering it fails the check.
                    Return False
                End If
                Dim w As Double = col.Width.Value
                ' Only adjacent columns are compared: widths 10, 12, 10 pass, while 10, 10, 12
                ' fail at column 2. One Column entry spanning several of these columns gives them
                ' equal widths and so fails.
                If preWidth = w Then
                    '幅が少なくとも1つは異なっていないとダメ
                    Return False
                End If
                preWidth = w
            Next
        End Using
        Try
            ' Deletion errors are swallowed; the result is True whether or not the file was
            ' removed.
            fi.Delete()
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' All Sheet entries of the workbook in document order; GetSheet indexes into this sequence.
    ''' </summary>
    Public Function GetSheets(ByVal document As SpreadsheetDocument) As IEnumerable(Of Sheet)
        Dim wbPart As WorkbookPart = document.WorkbookPart
        Return wbPart.Workbook.Descendants(Of Sheet)()
    End Function

    Public Function GetSheet(ByVal document As SpreadsheetDocument, ByVal sheetIndex As Integer) As Sheet
        Dim wbPart As WorkbookPart = document.WorkbookPart
        Dim sheets As IEnumerable(Of Sheet) = GetSheets(document)
        ' Zero-based index; an index at or past the sheet count gives Nothing.
        If sheets.Count > sheetIndex Then
            Return sheets.ElementAt(sheetIndex)
        End If
        Return Nothing
    End Function

    ''' <summary> 指定されたシートインデックスのシートパートを取得する。 </summary>
    ''' <param name="document">対象ドキュメント</param>
    ''' <param name="sheetIndex">シートのインデックス</param>
    ''' <returns>シートのインスタンス</returns>
    Public Function GetWorkSheetPart(ByVal document As SpreadsheetDocument, _
        ByVal sheetIndex As Integer) As WorksheetPart
        Dim wbPart As WorkbookPart = document.WorkbookPart
        If wbPart.WorksheetParts Is Nothing Then
            Return Nothing
        End If
        Dim sheet As Sheet = GetSheet(document, sheetIndex)
        If sheet Is Nothing Then
            Return Nothing
        End If

        ' The Sheet's Id is the relationship id linking the workbook to the worksheet part that
        ' holds the cells.
        Dim wsPart As WorksheetPart = CType(wbPart.GetPartById(sheet.Id), WorksheetPart)
        Return wsPart
    End Function

    ''' <summary> 指定されたシートインデックスの、指定された行・列のCellインスタンスを取得する。 </summary>
    ''' <param name="document">対象ドキュメント</param>
    ''' <param name="sheetIndex">シートのインデックス</param>
    ''' <param name="row">行番号</param>
    ''' <param name="column">列番号</param>
    ''' <returns>Cellのインスタンス</returns>
    Public Function GetCell(ByVal document As SpreadsheetDocument, _
        ByVal sheetIndex As Integer, ByVal row As Integer, ByVal column As Integer) As Cell
        ' Builds an A1-style address, e.g. row 1, column 3 gives "C1".
        Dim address As String = String.Format("{0}{1}", GetColumnLetterFromNumber(column), row)
        Return GetCell(document, sheetIndex, address)
    End Function

    ''' <summary> 指定されたシートインデックスの、指定されたアドレスのCellインスタンスを取得する。 </summary>
    ''' <param name="document">対象ドキュメント</param>
    ''' <param name="sheetIndex">シートのインデックス</param>
    ''' <param name="address">アドレス（A1形式）</param>
    ''' <returns>Cellのインスタンス</returns>
    Private Function GetCell(ByVal document As SpreadsheetDocument, _
        ByVal sheetIndex As Integer, ByVal address As String) As Cell

        Dim wsPart As WorksheetPart = GetWorkSheetPart(document, sheetIndex)
        If wsPart Is Nothing Then
            Return Nothing
        End If

        ' Linear scan over every cell of the sheet; cells not written in the file are absent and
        ' give Nothing.
        Dim theCell As Cell = wsPart.Worksheet.Descendants(Of Cell).Where(Function(c) c.CellReference = address).FirstOrDefault()
        Return theCell
    End Function

    ''' <summary> 指定されたシートインデックスの、指定された行・列のCellの値を取得する。 </summary>
    ''' <param name="document">対象ドキュメント</param>
    ''' <param name="sheetIndex">シートのインデックス</param>
    ''' <param name="row">行番号</param>
    ''' <param name="column">列番号</param>
    ''' <returns>Cellの値</returns>
    Public Function GetCellValue(ByVal document As SpreadsheetDocument, _
        ByVal sheetIndex As Integer, ByVal row As Integer, ByVal column As Integer) _
        As String
        Dim theCell As Cell = GetCell(document, sheetIndex, row, column)
        Return GetCellValue(document, theCell)
    End Function

    ''' <summary> 指定されたCellの値を取得する。 </summary>
    ''' <param name="document">対象ドキュメント</param>
    ''' <param name="cell">Cellのインスタンス</param>
    ''' <returns>Cellの値</returns>
    Public Function GetCellValue(ByVal document As SpreadsheetDocument,
        ByVal cell As Cell) As String
        Dim wbPart As WorkbookPart = document.WorkbookPart

        ' Missing cells read as an empty string, which VerifyInner treats as blank.
        If cell Is Nothing Then
            Return String.Empty
        End If
        If Not cell.DataType Is Nothing _
           AndAlso cell.DataType.Value = CellValues.SharedString Then

            ' For shared strings the cell text is an index into the shared string table, e.g. "3"
            ' selects the fourth item.
            Dim ssid As Integer = Integer.Parse(cell.InnerText)
            Dim sst As SharedStringItem = wbPart.SharedStringTablePart.SharedStringTable.Elements(Of SharedStringItem).ElementAt(ssid)
            Return sst.Text.InnerText
        Else
            ' Other cells return their raw stored text, so numbers come back in their stored
            ' string form.
            If cell.CellValue Is Nothing Then
                Return cell.InnerText
            Else
                Return cell.CellValue.InnerText
            End If
        End If
    End Function

    ''' <summary> 指定されたシートインデックスの、指定された列インデックスのColumnインスタンスを取得する。 </summary>
    ''' <param name="document">対象ドキュメント</param>
    ''' <param name="sheetIndex">シートのインデックス</param>
    ''' <param name="columnIndex">列のインデックス</param>
    ''' <returns>Columnのインスタンス</returns>
    Public Function GetColumn(ByVal document As SpreadsheetDocument, _
        ByVal sheetIndex As Integer, ByVal columnIndex As Integer) As Column

        Dim wsPart As WorksheetPart = GetWorkSheetPart(document, sheetIndex)
        If wsPart Is Nothing Then
            Return Nothing
        End If
        ' A Column element covers the 1-based range Min..Max and the first range containing
        ' columnIndex wins, e.g. Min 2, Max 4 answers for columns 2, 3 and 4.
        Dim theColumn As Column = wsPart.Worksheet.Descendants(Of Column).Where(Function(c) CType(c.Min, UInt32Value).Value <= columnIndex AndAlso columnIndex <= CType(c.Max, UInt32Value).Value).FirstOrDefault()
        Return theColumn
    End Function

    ''' <summary> 列の順序を元に英字表記を取得する。 </summary>
    ''' <param name="column">列の順序</param>
    ''' <returns>英字表記</returns>
    Public Shared Function GetColumnLetterFromNumber(column As Integer) As String
        ' Columns are 1-based; zero or negative values are rejected.
        If column <= 0 Then
            Throw New ArgumentOutOfRangeException("column", "Must be more than 0")
        End If

        Dim builder As StringBuilder = New StringBuilder(6)
        While column > 0
            ' Bijective base 26: a remainder of 0 means Z and borrows one from the next digit. For
            ' 28, 28 Mod 26 = 2 gives B and 28 \ 26 = 1 gives A, so "AB". For 52, remainder 0
            ' becomes 26 (Z) and the quotient 2 - 1 = 1 gives A, so "AZ".
            Dim remainder As Integer = column Mod 26
            column \= 26
            If remainder = 0 Then
                remainder = 26
                column -= 1
            End If
            ' ChrW(64 + 1) is A, so remainders 1 to 26 map to A to Z; letters are prepended so the
            ' most significant one ends up first.
            builder.Insert(0, ChrW(64 + remainder))
        End While

        Return builder.ToString()
    End Function
End Class
