' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: the font of a range (Bold, Name, Size).
' It sets the ClosedXML style, which is written to the .xlsx file.

Namespace Microsoft.Office.Interop.Excel

    Public Class Font

        Private ReadOnly _range As Range

        Friend Sub New(range As Range)
            _range = range
        End Sub

        Public Property Bold As Object
            Get
                Return _range.Style.Font.Bold
            End Get
            Set(value As Object)
                _range.Style.Font.Bold = CBool(value)
            End Set
        End Property

        Public Property Name As Object
            Get
                Return _range.Style.Font.FontName
            End Get
            Set(value As Object)
                _range.Style.Font.FontName = CStr(value)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return _range.Style.Font.FontSize
            End Get
            Set(value As Object)
                _range.Style.Font.FontSize = CDbl(value)
            End Set
        End Property

    End Class

End Namespace
