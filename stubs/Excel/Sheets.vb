' Stand-in for Microsoft.Office.Interop.Excel, backed by ClosedXML: the Worksheets/Sheets collection of a workbook.
' Each ClosedXML worksheet gets one Worksheet object, so the same sheet always comes back as the same object.

Imports ClosedXML.Excel

Namespace Microsoft.Office.Interop.Excel

    Public Class Sheets

        Private ReadOnly _book As Workbook
        Private ReadOnly _wrappers As New Dictionary(Of IXLWorksheet, Worksheet)

        Friend Sub New(book As Workbook)
            _book = book
        End Sub

        ' Item by name (any case) or by 1-based position. Like Excel's, it returns Object.
        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    Dim name As String = CStr(Index)
                    For Each ws As IXLWorksheet In _book.Book.Worksheets
                        If String.Equals(ws.Name, name, StringComparison.OrdinalIgnoreCase) Then
                            Return Wrap(ws)
                        End If
                    Next
                    Throw New ArgumentException("No existe la hoja """ & name & """.")
                End If
                Dim position As Integer = CInt(Index)
                If position < 1 OrElse position > Count Then
                    Throw New ArgumentOutOfRangeException("Index", "Índice fuera del intervalo: " & position)
                End If
                Return Wrap(_book.Book.Worksheet(position))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _book.Book.Worksheets.Count
            End Get
        End Property

        ' Adds a sheet named "HojaN" before Before or after After (before the active sheet when neither is
        ' given) and makes it the active sheet. Nothing and Missing.Value both mean an argument is absent.
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing,
                            Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
            Dim position As Integer
            If Given(After) Then
                position = CType(After, Worksheet).Sheet.Position + 1
            ElseIf Given(Before) Then
                position = CType(Before, Worksheet).Sheet.Position
            Else
                position = _book.Active.Sheet.Position
            End If

            Dim n As Integer = Me.Count + 1
            Do While _book.Book.Worksheets.Contains("Hoja" & n)
                n += 1
            Loop

            Dim added As Worksheet = Wrap(_book.Book.Worksheets.Add("Hoja" & n, position))
            _book.Active = added
            Return added
        End Function

        Friend Function Wrap(ws As IXLWorksheet) As Worksheet
            Dim wrapper As Worksheet = Nothing
            If Not _wrappers.TryGetValue(ws, wrapper) Then
                wrapper = New Worksheet(_book, ws)
                _wrappers.Add(ws, wrapper)
            End If
            Return wrapper
        End Function

        Friend Sub Forget(ws As IXLWorksheet)
            _wrappers.Remove(ws)
        End Sub

        Friend Shared Function Given(arg As Object) As Boolean
            Return arg IsNot Nothing AndAlso Not TypeOf arg Is System.Reflection.Missing
        End Function

    End Class

End Namespace
