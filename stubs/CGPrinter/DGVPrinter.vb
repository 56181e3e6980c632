' STAND-IN for the CGPrinter DataGridView printer library, which cannot be had here.
' It holds the members that funzioni_generali.PrintDataGrid sets and calls.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace CGPrinter

    Public Class DGVPrinter

        Public Enum Alignment
            NotSet
            Left
            Right
            Center
        End Enum

        Public Enum ColumnWidthSetting
            CellWidth
            DataWidth
            Porportional
        End Enum

        Public Enum RowHeightSetting
            DataHeight
            CellHeight
        End Enum

        Public Property printDocument As New PrintDocument()
        Public Property PrinterName As String
        Public Property PrintMargins As Margins
        Public Property Title As String = ""
        Public Property TitleFont As Font
        Public Property TitleSpacing As Single
        Public Property TitleAlignment As StringAlignment
        Public Property SubTitle As String = ""
        Public Property SubTitleFont As Font
        Public Property SubTitleSpacing As Single
        Public Property SubTitleAlignment As StringAlignment
        Public Property SubTitleFormatFlags As StringFormatFlags
        Public Property Footer As String = ""
        Public Property FooterFont As Font
        Public Property FooterSpacing As Single
        Public Property FooterAlignment As StringAlignment
        Public Property PageNumbers As Boolean
        Public Property PageNumberInHeader As Boolean
        Public Property PageNumberAlignment As StringAlignment
        Public Property PorportionalColumns As Boolean
        Public Property TableAlignment As Alignment
        Public Property ColumnWidth As ColumnWidthSetting
        Public Property RowHeight As RowHeightSetting
        Public Property MaxCellWidth As Integer
        Public Property HeaderCellAlignment As StringAlignment
        Public Property HeaderCellFormatFlags As StringFormatFlags

        Public ReadOnly Property PrintSettings As PrinterSettings
            Get
                Return printDocument.PrinterSettings
            End Get
        End Property

        Public ReadOnly Property PageSettings As PageSettings
            Get
                Return printDocument.DefaultPageSettings
            End Get
        End Property

        Public Function GetTotalColumnsWidth(grid As DataGridView, ByRef multiline_header As Boolean) As Integer
            Throw New NotImplementedException()
        End Function

        Public Function DisplayPrintDialog() As DialogResult
            Throw New NotImplementedException()
        End Function

        Public Sub PrintPreviewNoDisplay(grid As DataGridView)
            Throw New NotImplementedException()
        End Sub

    End Class

End Namespace
