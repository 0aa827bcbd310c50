Imports Microsoft.VisualBasic.FileIO
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports MySql.Data.MySqlClient
Partial Public Class GenerarInforme
    ''' <summary>
    ''' Adds the sheet or section for one work centre and returns the name of the main sheet, never
    ''' the severance one. filaN and filaF are the next free rows of the main and severance sheets,
    ''' and are updated for the caller.
    ''' </summary>
    Function insertar_centro(olibro As excel.Workbook, lect As DataRow, finiquitosPestaña As Boolean, centroPestaña As Boolean, ByRef filaN As Long, ByRef filaF As Long, soloFiniquitos As Boolean) As String
        Dim hoja As excel.Worksheet
        'comprueba parámetros recividos
        If centroPestaña Then
            'creacion nueva hoja por centro
            hoja = olibro.Worksheets.Add(Missing.Value, olibro.Worksheets(olibro.Worksheets.Count), Missing.Value, Missing.Value)
            formato_hoja(olibro, hoja.Name.ToString)
            If soloFiniquitos Then
                ' Excel rejects sheet names longer than 31 characters, so the name is cut to 30,
                ' including the "Fiq " prefix.
                hoja.Name = Strings.Left("Fiq " & lect("centro_trabajo"), 30)
                'nombra el centro (a demanda de la petición de formato)
                olibro.Worksheets(hoja.Name).Range("b1").Value = "Finiquitos por centro"
            Else
                hoja.Name = Strings.Left(lect("centro_trabajo"), 30)
            End If
            'escribe nombre del centro en celda
            olibro.Worksheets(hoja.Name).Range("b3").Value = lect("centro_trabajo")
            'setea contador
            filaN = 4
        Else
            ' Without a sheet per centre, every centre shares one summary sheet and each gets a
            ' section at the caller's filaN.
            Dim nombre_hoja As String = ""
            If soloFiniquitos Then
                nombre_hoja = "Finiquitos por centro"
            Else
                nombre_hoja = "Resumen por centro"
            End If
            'los gestiona en la misma hoja. // comprobar que exista hoja
            If BuscarHoja(olibro, nombre_hoja) Then
                hoja = olibro.Worksheets(nombre_hoja)
                'hay que añadir el nombre del centro debajo 
                olibro.Worksheets(hoja.Name).Range("b" & filaN & ":h" & filaN).Merge()
                olibro.Worksheets(hoja.Name).Range("b" & filaN & ":h" & filaN).font.bold = True
                olibro.Worksheets(hoja.Name).Range("b" & filaN & ":h" & filaN).font.name = "SansSerif"
                olibro.Worksheets(hoja.Name).Range("b" & filaN & ":h" & filaN).font.size = 12
                'escribe nombre del centro en celda
                olibro.Worksheets(hoja.Name).Range("b" & filaN).Value = lect("centro_trabajo")
                'setea contador
                filaN = filaN + 2 'añade 2 filas de separación al ser nombre con formato estandarizado
            Else
                ' The first centre creates the shared sheet, so its name goes at B3 like a
                ' per-centre sheet instead of at filaN.
                hoja = olibro.Worksheets.Add(Missing.Value, olibro.Worksheets(olibro.Worksheets.Count), Missing.Value, Missing.Value)
                formato_hoja(olibro, hoja.Name.ToString)
                If soloFiniquitos Then
                    hoja.Name = "Finiquitos por centro"
                    olibro.Worksheets(hoja.Name).Range("b1").Value = "Finiquitos por centro"
                Else
                    hoja.Name = "Resumen por centro"
                End If

                'escribe nombre del centro en celda
                olibro.Worksheets(hoja.Name).Range("b3").Value = lect("centro_trabajo")
                'setea contador
                filaN = filaN + 1
            End If
        End If

        'en caso de querer la pestaña de finiquitos para luego poder hacer la suma individual si interesa //

        If finiquitosPestaña And centroPestaña Then
            'creacion nueva hoja por centro
            Dim hojaFin As excel.Worksheet = olibro.Worksheets.Add(Missing.Value, olibro.Worksheets(olibro.Worksheets.Count), Missing.Value, Missing.Value)
            ' The severance sheet is cut to 30 characters for the same Excel name limit.
            hojaFin.Name = Strings.Left("Fiq " & lect("centro_trabajo"), 30)
            formato_hoja(olibro, hojaFin.Name.ToString)
            'escribr nombre del centro en celda
            olibro.Worksheets(hojaFin.Name).Range("b3").Value = lect("centro_trabajo")
            olibro.Worksheets(hojaFin.Name).Range("b1").Value = "Finiquitos por centro"

            ' Row 4 is the first free row, below the title at B1 and the centre name at B3.
            filaF = 4
        ElseIf finiquitosPestaña And centroPestaña = False Then
            'para realizarlo todo en la misma pestaña
            If BuscarHoja(olibro, "Finiquitos") Then
                ' This shared sheet is "Finiquitos", not the "Finiquitos por centro" sheet used
                ' when only severance pay is requested.
                Dim hojaFin As excel.Worksheet = olibro.Worksheets("Finiquitos")
                'hay que añadir el nombre del centro debajo 
                olibro.Worksheets(hojaFin.Name).Range("b" & filaF & ":h" & filaF).Merge()
                olibro.Worksheets(hojaFin.Name).Range("b" & filaF & ":h" & filaF).font.bold = True
                olibro.Worksheets(hojaFin.Name).Range("b" & filaF & ":h" & filaF).font.name = "SansSerif"
                olibro.Worksheets(hojaFin.Name).Range("b" & filaF & ":h" & filaF).font.size = 12
                'escribe nombre del centro en celda
                olibro.Worksheets(hojaFin.Name).Range("b" & filaF).Value = lect("centro_trabajo")
                'setea contador
                filaF = filaF + 2 'añade 2 filas de separación al ser nombre con formato estandarizado
            Else
                Dim hojaFin As excel.Worksheet = olibro.Worksheets.Add(Missing.Value, olibro.Worksheets(olibro.Worksheets.Count), Missing.Value, Missing.Value)
                hojaFin.Name = "Finiquitos"
                formato_hoja(olibro, hojaFin.Name.ToString)
                'escribe nombre del centro en celda
                olibro.Worksheets(hojaFin.Name).Range("b3").Value = lect("centro_trabajo")
                olibro.Worksheets(hojaFin.Name).Range("b1").Value = "Finiquitos por centro"
                'setea contador
                filaF = 4
            End If
        End If
        Return hoja.Name
    End Function
End Class
