' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: the fill colour of a range.
' It sets the ClosedXML style, which is written to the .xlsx file.

Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Interior

        Private ReadOnly _range As Range

        Friend Sub New(range As Range)
            _range = range
        End Sub

        ' The program passes System.Drawing.Color values (LightGray, Gold, White, LightCoral).
        Public WriteOnly Property Color As Object
            Set(value As Object)
                _range.Style.Fill.BackgroundColor = XLColor.FromColor(CType(value, System.Drawing.Color))
            End Set
        End Property

    End Class

End Namespace
