' Stand-in (not the vendor's code): the workbook file formats of Infragistics.Documents.Excel,
' written from the project's calls (the grid's Excel exporter takes one).
Namespace Infragistics.Documents.Excel

    Public Enum WorkbookFormat
        ''' <summary>The binary .xls format of Excel 97 to 2003.</summary>
        Excel97To2003 = 0
        ''' <summary>The Open XML .xlsx format of Excel 2007 and later.</summary>
        Excel2007 = 1
    End Enum

End Namespace
