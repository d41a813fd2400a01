' Stand-in (not the vendor's code): the grid's Excel exporter, written from the project's calls.
' Export writes the grid's visible columns (header captions first) and all of its rows, group-by
' rows as a line of their own, to a real workbook file with the NPOI package.
Imports System.ComponentModel
Imports System.IO
Imports Infragistics.Documents.Excel
Imports NPOI.SS.UserModel

Namespace Infragistics.Win.UltraWinGrid.ExcelExport

    Public Class UltraGridExcelExporter
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>Writes the grid to fileName in the given format (Excel97To2003: .xls).</summary>
        Public Sub Export(ByVal grid As UltraGrid, ByVal fileName As String, ByVal format As WorkbookFormat)
            If grid Is Nothing Then Throw New ArgumentNullException("grid")
            If String.IsNullOrEmpty(fileName) Then Throw New ArgumentNullException("fileName")
            Dim book As IWorkbook
            If format = WorkbookFormat.Excel2007 Then
                book = New NPOI.XSSF.UserModel.XSSFWorkbook()
            Else
                book = New NPOI.HSSF.UserModel.HSSFWorkbook()
            End If
            Dim sheetName As String = If(String.IsNullOrEmpty(grid.Name), "Sheet1", grid.Name)
            Dim sheet As ISheet = book.CreateSheet(sheetName)

            Dim cols As New List(Of UltraGridColumn)
            For Each c As UltraGridColumn In grid.DisplayLayout.Bands(0).Columns
                If Not c.Hidden Then cols.Add(c)
            Next

            Dim boldFont As IFont = book.CreateFont()
            boldFont.Boldweight = CShort(FontBoldWeight.Bold)
            Dim headerStyle As ICellStyle = book.CreateCellStyle()
            headerStyle.SetFont(boldFont)
            Dim dateStyle As ICellStyle = book.CreateCellStyle()
            dateStyle.DataFormat = book.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm:ss")

            Dim rowIndex As Integer = 0
            Dim header As IRow = sheet.CreateRow(rowIndex)
            For i As Integer = 0 To cols.Count - 1
                Dim cell As ICell = header.CreateCell(i)
                cell.SetCellValue(cols(i).Header.Caption)
                cell.CellStyle = headerStyle
                sheet.SetColumnWidth(i, Math.Min(255 * 256, Math.Max(2, cols(i).Width \ 7) * 256))
            Next
            rowIndex += 1
            WriteRows(grid.Rows, cols, sheet, rowIndex, headerStyle, dateStyle)

            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                book.Write(fs)
            End Using
        End Sub

        Private Shared Sub WriteRows(ByVal rows As RowsCollection, ByVal cols As List(Of UltraGridColumn), ByVal sheet As ISheet,
                                     ByRef rowIndex As Integer, ByVal groupStyle As ICellStyle, ByVal dateStyle As ICellStyle)
            For Each r As UltraGridRow In rows
                Dim g As UltraGridGroupByRow = TryCast(r, UltraGridGroupByRow)
                Dim xr As IRow = sheet.CreateRow(rowIndex)
                rowIndex += 1
                If g IsNot Nothing Then
                    Dim gc As ICell = xr.CreateCell(0)
                    gc.SetCellValue(g.Description)
                    gc.CellStyle = groupStyle
                    WriteRows(g.Rows, cols, sheet, rowIndex, groupStyle, dateStyle)
                    Continue For
                End If
                For i As Integer = 0 To cols.Count - 1
                    Dim v As Object = r.Cells(cols(i)).Value
                    If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                    Dim xc As ICell = xr.CreateCell(i)
                    If cols(i).ValueList IsNot Nothing Then
                        Dim it As ValueListItem = cols(i).ValueList.FindByDataValue(v)
                        If it IsNot Nothing Then v = it.DisplayText
                    End If
                    Select Case Type.GetTypeCode(v.GetType())
                        Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                             TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                            xc.SetCellValue(Convert.ToDouble(v))
                        Case TypeCode.Boolean
                            xc.SetCellValue(CBool(v))
                        Case TypeCode.DateTime
                            xc.SetCellValue(CDate(v))
                            xc.CellStyle = dateStyle
                        Case Else
                            Dim s As String = v.ToString()
                            If s.Length > 32767 Then s = s.Substring(0, 32767)
                            xc.SetCellValue(s)
                    End Select
                Next
            Next
        End Sub
    End Class

End Namespace
