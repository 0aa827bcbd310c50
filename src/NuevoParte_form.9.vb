' Validates a new hours entry before it is saved and returns False at the first check that fails.
' The basic checks run in every mode: employees, dates, responsible, subject and imputed hours.
' The configurable alerts run only when segundoPlano is False. Each alert reads its level from
' _miCnf under a letter key: "4" shows the message and blocks, "3" asks yes/no, "2" highlights
' controls through the form-wide alertaActiva flag, and any other value lets the entry pass.
Imports ControlDeHoras.Funciones_Extra
Imports MySqlConnector

Partial Public Class NuevoParte_form
    Inherits Form

    ''' <summary>
    ''' horas maps keys to entries whose Item("grupo") and Item("valor") are read. mult chooses
    ''' whether info_fechas or dia gets highlighted. A True segundoPlano skips every alert below and
    ''' silences most messages.
    ''' </summary>
    Private Function comprobarCampos(mult As Boolean, empleadosApicar As List(Of String), fechasApicar As List(Of String), horas As Hashtable, asuntoS As String, segundoPlano As Boolean, responsableSelect As String) As Boolean
        If empleadosApicar.Count = 0 Then
            If segundoPlano = False Then
                MsgBox("No hay empleados seleccionados", vbExclamation)
            End If

            Return False
        End If
        If fechasApicar.Count = 0 Then
            If segundoPlano = False Then
                MsgBox("No se han añadido fechas", vbExclamation)
            End If

            Return False
        End If
        ' Every date must pass IsDate. This message is shown even when segundoPlano is True,
        ' unlike the checks around it.
        For Each f As String In fechasApicar
            If IsDate(f) = False Then
                MsgBox("Fecha inválida", MsgBoxStyle.Critical)
                Return False
            End If
        Next


        If responsableSelect = "" Then
            If segundoPlano = False Then
                MsgBox("No se ha añadido un responsable", vbExclamation)
            End If

            Return False
        End If
        ' A Nothing string compares equal to "" in VB, so both empty forms are caught. The third
        ' test rejects a subject whose first hyphen is its last character: for "1234-", IndexOf
        ' gives 4 and Length − 1 is 4. A subject with no hyphen gives −1 and passes.
        If asuntoS = "" Or asuntoS = Nothing OrElse asuntoS.IndexOf("-") = asuntoS.Length - 1 Then
            If segundoPlano = False Then
                MsgBox("Falta el asunto", vbExclamation)
            End If

            Return False
        End If


        ' Nothing below sets this to False, so the alert block runs exactly when segundoPlano is
        ' False.
        Dim todoBienFormato As Boolean = True
        'comprobar si el hash de horas está vacio

        If horas.Count = 0 Then
            If segundoPlano = False Then
                MsgBox("No hay horas imputadas", vbExclamation)
            End If

            Return False
        End If

        If todoBienFormato And segundoPlano = False Then
            Dim horas_peticion_normales As Double = 0
            Dim horas_peticion_fest_viaje As Double = 0
            Dim alerta As Integer
            Dim alertaFest As Boolean
            ' Hours are summed by group: group 1 goes into the normal total, groups 5 and 6 into
            ' the festive/travel total, and other groups are ignored. An empty value counts as 0.
            ' Dots become commas before Double.Parse, so "7.5" is read as seven and a half under a
            ' comma-decimal culture.
            For Each h As DictionaryEntry In horas
                If h.Value.Item("grupo") = 1 Then
                    horas_peticion_normales += Double.Parse(IIf(h.Value.Item("valor") = "", 0, h.Value.Item("valor").Replace(".", ",")))
                ElseIf h.Value.Item("grupo") = 5 Or h.Value.Item("grupo") = 6 Then
                    horas_peticion_fest_viaje += Double.Parse(IIf(h.Value.Item("valor") = "", 0, h.Value.Item("valor").Replace(".", ",")))
                End If
            Next

            ' The normal-hours total is passed as text together with the employees and dates. A
            ' result of 1 raises alert "C".
            alerta = comprobarHorasNormalesMax(empleadosApicar, fechasApicar, horas_peticion_normales.ToString)
            If alerta = 1 Then
                If segundoPlano = False Then
                    ' On level "2", the first call paints the group-1 hour fields pink and returns
                    ' False. The next call finds alertaActiva set, restores the colour and carries
                    ' on, so the user accepts by submitting again.
                    Select Case _miCnf("C").Item("id_estado_alerta")
                        Case "4"
                            MsgBox(_miCnf("C").Item("alerta"), MsgBoxStyle.Critical)
                            Return False
                        Case "3"
                            If MsgBox(_miCnf("C").Item("alerta") & " ¿Quieres continuar?", vbYesNo) <> vbYes Then
                                Return False
                            End If
                        Case "2"
                            For Each par As DictionaryEntry In camposHoras
                                If par.Value.Item("id_grupo") = 1 Then
                                    par.Value.Item("campo").BackColor = Color.FromArgb(255, 204, 204)
                                End If
                            Next
                            ' This branch restores grey 231,227,226 instead of Color.Empty, which
                            ' the other alerts use.
                            If alertaActiva Then
                                For Each par As DictionaryEntry In camposHoras
                                    If par.Value.Item("id_grupo") = 1 Then
                                        par.Value.Item("campo").BackColor = Color.FromArgb(231, 227, 226)
                                    End If
                                Next
                                alertaActiva = False
                            Else
                                ' alertaActiva is one flag shared by every level-"2" alert. A flag
                                ' set here can be consumed on the next call by a different alert
                                ' that fires earlier in that run.
                                alertaActiva = True
                                Return False
                            End If
                    End Select
                Else
                    Return False
                End If
            End If


            ' The festive-date check receives emplPick, not the empleadosApicar list.
            alertaFest = comprobarFechaFestiva2(fechasApicar, emplPick)

            ' Alert "A" fires when any date is festive and normal hours were imputed. Level "2"
            ' also highlights info_fechas or dia, depending on mult.
            If alertaFest = True And horas_peticion_normales > 0 Then
                If segundoPlano = False Then
                    Select Case _miCnf("A").Item("id_estado_alerta")
                        Case "4"
                            MsgBox(_miCnf("A").Item("alerta"), MsgBoxStyle.Critical)
                            Return False
                        Case "3"
                            If MsgBox(_miCnf("A").Item("alerta") & " ¿Quieres continuar?", vbYesNo) <> vbYes Then
                                Return False
                            End If
                        Case "2"
                            For Each par As DictionaryEntry In camposHoras
                                If par.Value.Item("id_grupo") = 1 Then
                                    par.Value.Item("campo").BackColor = Color.FromArgb(255, 204, 204)
                                End If
                            Next
                            If mult = True Then
                                info_fechas.BackColor = Color.FromArgb(255, 204, 204)
                            Else
                                dia.BackColor = Color.FromArgb(255, 204, 204)
                            End If
                            If alertaActiva Then
                                For Each par As DictionaryEntry In camposHoras
                                    If par.Value.Item("id_grupo") = 1 Then
                                        par.Value.Item("campo").BackColor = Color.Empty
                                    End If
                                Next
                                If mult = True Then
                                    info_fechas.BackColor = Color.Empty
                                Else
                                    dia.BackColor = Color.Empty
                                End If
                                alertaActiva = False
                            Else
                                alertaActiva = True
                                Return False
                            End If
                    End Select
                Else
                    Return False
                End If
            End If


            ' Alert "F" needs festive/travel hours on a festive date, plus a True result from
            ' comprobarSiTengoHorasFestivas. That call is keyed by the subasunto of the entry
            ' selected by AsuntoSel, not by asuntoS.
            If alertaFest = True And horas_peticion_fest_viaje > 0 Then
                If comprobarSiTengoHorasFestivas(empleadosApicar, fechasApicar, asuntos_ids(AsuntoSel).Item("id_subasunto")) Then
                    If segundoPlano = False Then
                        Select Case _miCnf("F").Item("id_estado_alerta")
                            Case "4"
                                MsgBox(_miCnf("F").Item("alerta"), MsgBoxStyle.Critical)
                                Return False
                            Case "3"
                                If MsgBox(_miCnf("F").Item("alerta") & " ¿Quieres continuar?", vbYesNo) <> vbYes Then
                                    Return False
                                End If
                            Case "2"
                                For Each par As DictionaryEntry In camposHoras
                                    ' Only enabled group-5 and group-6 fields are coloured, and
                                    ' only those same fields are cleared on the second pass.
                                    If par.Value.Item("campo").Enabled AndAlso (par.Value.Item("id_grupo") = 5 Or par.Value.Item("id_grupo") = 6) Then
                                        par.Value.Item("campo").BackColor = Color.FromArgb(255, 204, 204)
                                    End If
                                Next
                                If mult = True Then
                                    info_fechas.BackColor = Color.FromArgb(255, 204, 204)
                                Else
                                    dia.BackColor = Color.FromArgb(255, 204, 204)
                                End If
                                If alertaActiva Then
                                    For Each par As DictionaryEntry In camposHoras
                                        If par.Value.Item("campo").Enabled AndAlso (par.Value.Item("id_grupo") = 5 Or par.Value.Item("id_grupo") = 6) Then
                                            par.Value.Item("campo").BackColor = Color.Empty
                                        End If
                                    Next
                                    If mult = True Then
                                        info_fechas.BackColor = Color.Empty
                                    Else
                                        dia.BackColor = Color.Empty
                                    End If
                                    alertaActiva = False
                                Else
                                    alertaActiva = True
                                    Return False
                                End If
                        End Select
                    Else
                        Return False
                    End If
                End If
            End If


        End If


        ' The remaining alerts also run only in interactive mode. They are checked even when the
        ' hour alerts above were accepted.
        If segundoPlano = False Then
            ' asuntoS must be a key of asuntos_ids. Alert "B" fires when that subject's book state
            ' is "Cerrado", and level "2" highlights h_normales and asunto.
            If asuntos_ids(asuntoS).Item("estado_asunto_libro") = "Cerrado" Then
                Select Case _miCnf("B").Item("id_estado_alerta")
                    Case "4"
                        MsgBox(_miCnf("B").Item("alerta"), MsgBoxStyle.Critical)
                        Return False
                    Case "3"
                        If MsgBox(_miCnf("B").Item("alerta") & " ¿Quieres continuar?", vbYesNo) <> vbYes Then
                            Return False
                        End If
                    Case "2"
                        h_normales.BackColor = Color.FromArgb(255, 204, 204)
                        asunto.BackColor = Color.FromArgb(255, 204, 204)
                        If alertaActiva Then
                            h_normales.BackColor = Color.Empty
                            asunto.BackColor = Color.Empty
                            alertaActiva = False
                        Else
                            alertaActiva = True
                            Return False
                        End If
                End Select
            End If

            ' "-1" means no employee is busy. Any other value describes the conflict, and only the
            ' level-"3" prompt shows that text.
            Dim res_emp_ocupado As String = comprobarEstadoEmpleados(empleadosApicar)

            If res_emp_ocupado = "-1" Then
                'todo ok
            Else
                Select Case _miCnf("E").Item("id_estado_alerta")
                    Case "4"
                        MsgBox(_miCnf("E").Item("alerta"), MsgBoxStyle.Critical)
                        Return False
                    Case "3"
                        If MsgBox(_miCnf("E").Item("alerta") & ", conflicto con : " & res_emp_ocupado & " ¿Quieres continuar?", vbYesNo) <> vbYes Then
                            Return False
                        End If
                    Case "2"
                        empleados.BackColor = Color.FromArgb(255, 204, 204)
                        If alertaActiva Then
                            empleados.BackColor = Color.Empty
                            alertaActiva = False
                        Else
                            alertaActiva = True
                            Return False
                        End If
                End Select
            End If

            ' "1" means no calendar conflict, and any other text is shown in parentheses. Only
            ' levels "4" and "3" are handled, so level "2" lets a conflict through without
            ' highlighting.
            Dim conflicto As String = comprobaHorasCalendario(empleadosApicar)
            If conflicto = "1" Then

            Else
                Select Case _miCnf("J").Item("id_estado_alerta")

                    Case "4"

                        MsgBox(_miCnf("J").Item("alerta") & " (" & conflicto & ")", MsgBoxStyle.Critical)
                        Return False
                    Case "3"
                        If MsgBox(_miCnf("J").Item("alerta") & " (" & conflicto & "), ¿Quieres continuar?", vbYesNo) <> vbYes Then
                            Return False
                        End If

                End Select
            End If
        End If

        ' Reached when every check passed or every raised alert was accepted.
        Return True
    End Function


End Class
