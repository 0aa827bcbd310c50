' Fills a template sheet named "Hoja1" with one worker's contract status, dates, hour totals and
' alert list, then copies its "horas_empleado" range into a destination sheet. insertar_empleado
' calls insertar_datos first, pastes the filled block, and then resets the template for the next
' worker. The class fields f_fin_OLD and f_alta_OLD carry the previous worker's contract period
' from one call to the next. Because of that, the gold period banner depends on the order in which
' rows are passed in.
Imports ControlDeHoras.cGlobales.cFunciones
Imports System.Math
Imports MySqlConnector
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.Constants


Partial Public Class GenerarInforme


    ''' <summary>
    ''' Works out a status label from the contract dates and the alert count, then writes the values
    ''' into Hoja1. When detallado is False, only a1 and e1 are written, but the stored
    ''' previous-period fields are still updated.
    ''' </summary>
    Public Sub insertar_datos(olibro As Excel.Workbook, r As DataRow, total_tipos As Integer, detallado As Boolean)

        Dim cc As String = ""
        Dim d_alta As String = ""

        ' The contract counts as still running if it has no end date, ends after fecha_fin, or
        ' starts after fecha_fin. `Or` and IIf evaluate every operand, so both date columns are
        ' read whatever their values.
        If IsDBNull(r.Item("f_fin_contrato")) Or (IIf(Not IsDBNull(r.Item("f_fin_contrato")), r.Item("f_fin_contrato"), fecha_fin) > fecha_fin) Or r.Item("f_alta_contrato") > fecha_fin Then
            If r.Item("cuenta_alertas") > 0 Then
                cc = "NO VALIDADO"
            Else
                cc = "VALIDADO"
            End If

        Else
            If r.Item("cuenta_alertas") > 0 Then
                cc = "FINIQUITADO NO VALIDADO"
            Else
                cc = "FINIQUITADO VALIDADO"
            End If
        End If

        Dim f_fin_contrato As Double
        Dim f_alta_contrato As Double

        Dim fecha As DateTime

        ' Each contract date becomes an OLE Automation serial only when it falls on or before
        ' fecha_fin. Otherwise it becomes 0, which is later shown as "-". The string form of the
        ' value must match "dd/MM/yyyy" or ParseExact throws.
        If Not IsDBNull(r.Item("f_fin_contrato")) Then
            If r.Item("f_fin_contrato") <= fecha_fin Then
                fecha = DateTime.ParseExact(r.Item("f_fin_contrato"), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                f_fin_contrato = fecha.ToOADate
            Else
                f_fin_contrato = 0
            End If
        Else
            f_fin_contrato = 0
        End If


        If Not IsDBNull(r.Item("f_alta_contrato")) Then
            If r.Item("f_alta_contrato") <= fecha_fin Then
                fecha = DateTime.ParseExact(r.Item("f_alta_contrato"), "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
                f_alta_contrato = fecha.ToOADate
            Else
                f_alta_contrato = 0
            End If
        Else
            f_alta_contrato = 0
        End If

        olibro.Worksheets("Hoja1").Range("a1") = r.Item("titulo_trabajador")
        olibro.Worksheets("Hoja1").Range("e1") = cc

        If detallado Then


            olibro.Worksheets("Hoja1").Range("e3") = "Contrato"
            olibro.Worksheets("Hoja1").Range("e4") = "Fecha alta contrato:"
            olibro.Worksheets("Hoja1").Range("f4") = IIf(f_alta_contrato = 0, "-", f_alta_contrato)
            olibro.Worksheets("Hoja1").Range("f4").NumberFormat = "dd/MM/yyyy"

            olibro.Worksheets("Hoja1").Range("e5") = "Fecha baja contrato:"
            olibro.Worksheets("Hoja1").Range("f5") = IIf(f_fin_contrato = 0, "-", f_fin_contrato)
            olibro.Worksheets("Hoja1").Range("f5").NumberFormat = "dd/MM/yyyy"

            olibro.Worksheets("Hoja1").Range("e6") = "Dias laborables:"
            olibro.Worksheets("Hoja1").Range("f6") = r.Item("total_dias_lab")

            olibro.Worksheets("Hoja1").Range("e7") = "% Jornada:"
            olibro.Worksheets("Hoja1").Range("f7") = r.Item("porcentaje_jornada")

            olibro.Worksheets("Hoja1").Range("e9") = "Para este contrato según convenio"

            olibro.Worksheets("Hoja1").Range("f10") = "Empleado"
            olibro.Worksheets("Hoja1").Range("g10") = "Teóricas Min"
            olibro.Worksheets("Hoja1").Range("h10") = "Teóricas Max"

            olibro.Worksheets("Hoja1").Range("e11") = "Horas Convencionales"
            olibro.Worksheets("Hoja1").Range("e12") = "Horas Extras"

            olibro.Worksheets("Hoja1").Range("f11") = r.Item("total_horas_conv_emple")
            olibro.Worksheets("Hoja1").Range("f12") = r.Item("total_horas_ext_emple")

            olibro.Worksheets("Hoja1").Range("g11") = r.Item("total_horas_conv_teoricas_min")
            olibro.Worksheets("Hoja1").Range("g12") = r.Item("total_horas_ext_teoricas_min")

            olibro.Worksheets("Hoja1").Range("h11") = r.Item("total_horas_conv_teoricas_max")
            olibro.Worksheets("Hoja1").Range("h12") = r.Item("total_horas_ext_teoricas_max")

            ' Alerts arrive as one comma-separated string. For example, "x,y,z" gives a.Count = 3
            ' and the text "3 alertas para este empleado".
            If r.Item("alerta_concat").ToString.Equals("") = False Then
                Dim a As String() = r.Item("alerta_concat").Split(",")
                olibro.Worksheets("Hoja1").Range("j2") = a.Count & " alertas para este empleado"

                ' Alerts fill column k from row 2 downward. After each total_tipos entries, they
                ' continue in the next column letter, again from row 2. Because Mod is evaluated
                ' on every pass, total_tipos must be nonzero whenever alerts exist.
                Dim fil As Integer = 2
                Dim col As String = "k"
                For j As Integer = 0 To a.Count - 1

                    ' Example with total_tipos = 3 and 5 alerts: k2, k3 and k4 are filled. At j =
                    ' 3, j2:j4 is merged, col becomes "l" and fil becomes 2. Then l2 and l3 are
                    ' filled.
                    If j Mod total_tipos = 0 And j > 0 Then
                        If col = "k" Then
                            olibro.Worksheets("Hoja1").Range("j2:j" & fil - 1).Merge()
                            olibro.Worksheets("Hoja1").Range("j2:j" & fil).VerticalAlignment = xlCenter
                            olibro.Worksheets("Hoja1").Range("j2:j" & fil).HorizontalAlignment = xlCenter
                        End If

                        ' Chr(Asc(col) + 1) moves to the next letter: "k" becomes "l", and so on.
                        col = Chr(Asc(col) + 1)
                        fil = 2


                    End If

                    olibro.Worksheets("Hoja1").Range(col & fil) = a(j)

                    ' If every alert fit in column k, the wrap branch never ran, so the j-column
                    ' merge happens here after the last alert.
                    If j = a.Count - 1 And col.Equals("k") Then
                        olibro.Worksheets("Hoja1").Range("j2:j" & fil).Merge()
                        olibro.Worksheets("Hoja1").Range("j2:j" & fil).VerticalAlignment = xlCenter
                        olibro.Worksheets("Hoja1").Range("j2:j" & fil).HorizontalAlignment = xlCenter
                    End If


                    fil = fil + 1
                Next


            End If


            ' The base 1899-12-31 plus (serial − 1) days gives 1899-12-30 plus the serial, which
            ' is the OLE Automation epoch. This turns the stored serial back into its date.
            fecha = New DateTime(1899, 12, 31)

            ' A start date before fecha_inicio is clamped to fecha_inicio. With f_alta_contrato =
            ' 0, the rebuilt date is 1899-12-30, so the clamp applies unless fecha_inicio is even
            ' earlier.
            d_alta = IIf(fecha.AddDays(f_alta_contrato - 1) < fecha_inicio, fecha_inicio, fecha.AddDays(f_alta_contrato - 1).ToString("yyyy-MM-dd"))

            ' The gold banner is shown only for an ended contract whose period differs from the
            ' previous call's stored period. Consecutive rows with the same period leave g1 blank.
            If (f_fin_contrato <> 0) And (f_fin_contrato <> f_fin_OLD Or d_alta <> f_alta_OLD) Then
                olibro.Worksheets("Hoja1").Range("g1:h1").Merge()
                olibro.Worksheets("Hoja1").Range("g1:h1").VerticalAlignment = xlCenter
                olibro.Worksheets("Hoja1").Range("g1:h1").HorizontalAlignment = xlCenter

                olibro.Worksheets("Hoja1").Range("g1:h1").font.bold = True
                olibro.Worksheets("Hoja1").Range("g1:h1").font.name = "Calibri"
                olibro.Worksheets("Hoja1").Range("g1:h1").font.size = 11

                olibro.Worksheets("Hoja1").Range("g1:h1").Interior.Color = System.Drawing.Color.Gold
                olibro.Worksheets("Hoja1").Range("g1") = "Desde " & d_alta & " Hasta " & fecha.AddDays(f_fin_contrato - 1).ToString("yyyy-MM-dd")

            Else
                olibro.Worksheets("Hoja1").Range("g1") = ""
                olibro.Worksheets("Hoja1").Range("g1:h1").Interior.Color = System.Drawing.Color.White
            End If

        End If


        ' These values are stored after every call, including non-detailed ones, where d_alta is
        ' still "".
        f_fin_OLD = f_fin_contrato
        f_alta_OLD = d_alta


    End Sub


    ''' <summary>
    ''' filaN and filaF are passed ByRef, so the caller's next paste row keeps advancing across
    ''' calls. filaF is used for the finiquito destinations and filaN for the worker's own sheet.
    ''' </summary>
    Public Sub insertar_empleado(olibro As Excel.Workbook, nombre As String, ByRef filaN As Long, ByRef filaF As Long, r_Ant As DataRow, total_tipos As Integer, detallado As Boolean, finiquitosPestaña As Boolean, finiquito As Boolean, centroPestaña As Boolean)

        insertar_datos(olibro, r_Ant, total_tipos, detallado)

        ' Cells written to Hoja1 reach the destination only where they lie inside the copied
        ' "horas_empleado" range.
        olibro.Worksheets("Hoja1").Range("horas_empleado").Copy()
        If finiquitosPestaña And finiquito And centroPestaña Then
            ' The sheet name is cut to 30 characters because Excel rejects sheet names longer than
            ' 31.
            olibro.Worksheets(Strings.Left("Fiq " & nombre, 30)).Range("b" & filaF).PasteSpecial()

            olibro.ActiveSheet.Range("b" & filaF & ":h" & filaF).RowHeight = 18.75

            ' The counter skips the block's height plus one blank row. For example, a 12-row block
            ' pasted at row 3 moves the next paste to row 16.
            filaF = filaF + olibro.Worksheets("Hoja1").Range("horas_empleado").Rows.Count + 1

        ElseIf finiquitosPestaña And finiquito And Not centroPestaña Then
            olibro.Worksheets("Finiquitos").Range("b" & filaF).PasteSpecial()

            olibro.ActiveSheet.Range("b" & filaF & ":h" & filaF).RowHeight = 18.75
            filaF = filaF + olibro.Worksheets("Hoja1").Range("horas_empleado").Rows.Count + 1

        Else
            olibro.Worksheets(nombre).Range("b" & filaN).PasteSpecial()

            olibro.Worksheets(nombre).Range("b" & filaN & ":h" & filaN).RowHeight = 18.75
            filaN = filaN + olibro.Worksheets("Hoja1").Range("horas_empleado").Rows.Count + 1

        End If


        ' The template cells are reset so that values from this worker cannot appear in the next
        ' pasted block.
        With olibro.Worksheets("Hoja1")
            .range("a1") = "0"
            .range("e1") = "0"
            For j = 2 To .Range("horas_empleado").rows.count
                .range("c" & j) = 0
            Next
        End With



        ' esta era la clave
        olibro.Worksheets("Hoja1").range("i:o").Clear()
    End Sub

End Class
