<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReformaCalendarioDetalles
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReformaCalendarioDetalles))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.MonthCalendar12 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar11 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar10 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar9 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar8 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar7 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar6 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar5 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar4 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar3 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar2 = New Pabo.Calendar.MonthCalendar()
        Me.MonthCalendar1 = New Pabo.Calendar.MonthCalendar()
        Me.titulo = New System.Windows.Forms.Label()
        Me.GroupBox_cnf_horario = New System.Windows.Forms.GroupBox()
        Me.periodo_abierto = New System.Windows.Forms.CheckBox()
        Me.max = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.min = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.anadir_periodo = New System.Windows.Forms.Button()
        Me.f_fin_periodo = New System.Windows.Forms.DateTimePicker()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.f_ini_periodo = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.combo_tipos_horas = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox_dias = New System.Windows.Forms.GroupBox()
        Me.check_v = New System.Windows.Forms.CheckBox()
        Me.check_j = New System.Windows.Forms.CheckBox()
        Me.check_x = New System.Windows.Forms.CheckBox()
        Me.check_m = New System.Windows.Forms.CheckBox()
        Me.check_l = New System.Windows.Forms.CheckBox()
        Me.combo_tipos_dias = New System.Windows.Forms.ComboBox()
        Me.combo_bases = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox_alertas = New System.Windows.Forms.GroupBox()
        Me.grid_alertas = New System.Windows.Forms.DataGridView()
        Me.guardar_calendario = New System.Windows.Forms.Button()
        Me.GroupBox_horario = New System.Windows.Forms.GroupBox()
        Me.grid_horario = New System.Windows.Forms.DataGridView()
        Me.GroupBox_cnf_festivos = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.radio_exceso = New System.Windows.Forms.RadioButton()
        Me.radio_centro = New System.Windows.Forms.RadioButton()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.Panel1.SuspendLayout()
        Me.GroupBox_cnf_horario.SuspendLayout()
        CType(Me.max, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.min, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox_dias.SuspendLayout()
        Me.GroupBox_alertas.SuspendLayout()
        CType(Me.grid_alertas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_horario.SuspendLayout()
        CType(Me.grid_horario, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_cnf_festivos.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.MonthCalendar12)
        Me.Panel1.Controls.Add(Me.MonthCalendar11)
        Me.Panel1.Controls.Add(Me.MonthCalendar10)
        Me.Panel1.Controls.Add(Me.MonthCalendar9)
        Me.Panel1.Controls.Add(Me.MonthCalendar8)
        Me.Panel1.Controls.Add(Me.MonthCalendar7)
        Me.Panel1.Controls.Add(Me.MonthCalendar6)
        Me.Panel1.Controls.Add(Me.MonthCalendar5)
        Me.Panel1.Controls.Add(Me.MonthCalendar4)
        Me.Panel1.Controls.Add(Me.MonthCalendar3)
        Me.Panel1.Controls.Add(Me.MonthCalendar2)
        Me.Panel1.Controls.Add(Me.MonthCalendar1)
        Me.Panel1.Location = New System.Drawing.Point(25, 65)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(774, 486)
        Me.Panel1.TabIndex = 103
        '
        'MonthCalendar12
        '
        Me.MonthCalendar12.ActiveMonth.Month = 12
        Me.MonthCalendar12.ActiveMonth.Year = 2020
        Me.MonthCalendar12.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar12.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar12.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar12.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar12.Header.MonthSelectors = False
        Me.MonthCalendar12.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar12.ImageList = Nothing
        Me.MonthCalendar12.Location = New System.Drawing.Point(579, 323)
        Me.MonthCalendar12.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar12.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar12.Month.BackgroundImage = Nothing
        Me.MonthCalendar12.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar12.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar12.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar12.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar12.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar12.Name = "MonthCalendar12"
        Me.MonthCalendar12.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar12.SelectTrailingDates = False
        Me.MonthCalendar12.ShowFooter = False
        Me.MonthCalendar12.ShowToday = False
        Me.MonthCalendar12.ShowTrailingDates = False
        Me.MonthCalendar12.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar12.TabIndex = 112
        Me.MonthCalendar12.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar12.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar11
        '
        Me.MonthCalendar11.ActiveMonth.Month = 11
        Me.MonthCalendar11.ActiveMonth.Year = 2020
        Me.MonthCalendar11.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar11.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar11.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar11.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar11.Header.MonthSelectors = False
        Me.MonthCalendar11.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar11.ImageList = Nothing
        Me.MonthCalendar11.Location = New System.Drawing.Point(387, 323)
        Me.MonthCalendar11.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar11.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar11.Month.BackgroundImage = Nothing
        Me.MonthCalendar11.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar11.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar11.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar11.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar11.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar11.Name = "MonthCalendar11"
        Me.MonthCalendar11.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar11.SelectTrailingDates = False
        Me.MonthCalendar11.ShowFooter = False
        Me.MonthCalendar11.ShowToday = False
        Me.MonthCalendar11.ShowTrailingDates = False
        Me.MonthCalendar11.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar11.TabIndex = 111
        Me.MonthCalendar11.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar11.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar10
        '
        Me.MonthCalendar10.ActiveMonth.Month = 10
        Me.MonthCalendar10.ActiveMonth.Year = 2020
        Me.MonthCalendar10.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar10.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar10.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar10.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar10.Header.MonthSelectors = False
        Me.MonthCalendar10.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar10.ImageList = Nothing
        Me.MonthCalendar10.Location = New System.Drawing.Point(195, 323)
        Me.MonthCalendar10.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar10.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar10.Month.BackgroundImage = Nothing
        Me.MonthCalendar10.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar10.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar10.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar10.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar10.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar10.Name = "MonthCalendar10"
        Me.MonthCalendar10.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar10.SelectTrailingDates = False
        Me.MonthCalendar10.ShowFooter = False
        Me.MonthCalendar10.ShowToday = False
        Me.MonthCalendar10.ShowTrailingDates = False
        Me.MonthCalendar10.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar10.TabIndex = 110
        Me.MonthCalendar10.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar10.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar9
        '
        Me.MonthCalendar9.ActiveMonth.Month = 9
        Me.MonthCalendar9.ActiveMonth.Year = 2020
        Me.MonthCalendar9.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar9.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar9.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar9.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar9.Header.MonthSelectors = False
        Me.MonthCalendar9.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar9.ImageList = Nothing
        Me.MonthCalendar9.Location = New System.Drawing.Point(3, 323)
        Me.MonthCalendar9.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar9.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar9.Month.BackgroundImage = Nothing
        Me.MonthCalendar9.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar9.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar9.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar9.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar9.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar9.Name = "MonthCalendar9"
        Me.MonthCalendar9.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar9.SelectTrailingDates = False
        Me.MonthCalendar9.ShowFooter = False
        Me.MonthCalendar9.ShowToday = False
        Me.MonthCalendar9.ShowTrailingDates = False
        Me.MonthCalendar9.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar9.TabIndex = 109
        Me.MonthCalendar9.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar9.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar8
        '
        Me.MonthCalendar8.ActiveMonth.Month = 8
        Me.MonthCalendar8.ActiveMonth.Year = 2020
        Me.MonthCalendar8.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar8.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar8.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar8.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar8.Header.MonthSelectors = False
        Me.MonthCalendar8.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar8.ImageList = Nothing
        Me.MonthCalendar8.Location = New System.Drawing.Point(579, 163)
        Me.MonthCalendar8.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar8.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar8.Month.BackgroundImage = Nothing
        Me.MonthCalendar8.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar8.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar8.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar8.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar8.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar8.Name = "MonthCalendar8"
        Me.MonthCalendar8.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar8.SelectTrailingDates = False
        Me.MonthCalendar8.ShowFooter = False
        Me.MonthCalendar8.ShowToday = False
        Me.MonthCalendar8.ShowTrailingDates = False
        Me.MonthCalendar8.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar8.TabIndex = 108
        Me.MonthCalendar8.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar8.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar7
        '
        Me.MonthCalendar7.ActiveMonth.Month = 7
        Me.MonthCalendar7.ActiveMonth.Year = 2020
        Me.MonthCalendar7.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar7.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar7.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar7.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar7.Header.MonthSelectors = False
        Me.MonthCalendar7.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar7.ImageList = Nothing
        Me.MonthCalendar7.Location = New System.Drawing.Point(387, 163)
        Me.MonthCalendar7.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar7.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar7.Month.BackgroundImage = Nothing
        Me.MonthCalendar7.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar7.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar7.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar7.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar7.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar7.Name = "MonthCalendar7"
        Me.MonthCalendar7.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar7.SelectTrailingDates = False
        Me.MonthCalendar7.ShowFooter = False
        Me.MonthCalendar7.ShowToday = False
        Me.MonthCalendar7.ShowTrailingDates = False
        Me.MonthCalendar7.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar7.TabIndex = 107
        Me.MonthCalendar7.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar7.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar6
        '
        Me.MonthCalendar6.ActiveMonth.Month = 6
        Me.MonthCalendar6.ActiveMonth.Year = 2020
        Me.MonthCalendar6.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar6.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar6.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar6.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar6.Header.MonthSelectors = False
        Me.MonthCalendar6.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar6.ImageList = Nothing
        Me.MonthCalendar6.Location = New System.Drawing.Point(195, 163)
        Me.MonthCalendar6.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar6.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar6.Month.BackgroundImage = Nothing
        Me.MonthCalendar6.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar6.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar6.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar6.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar6.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar6.Name = "MonthCalendar6"
        Me.MonthCalendar6.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar6.SelectTrailingDates = False
        Me.MonthCalendar6.ShowFooter = False
        Me.MonthCalendar6.ShowToday = False
        Me.MonthCalendar6.ShowTrailingDates = False
        Me.MonthCalendar6.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar6.TabIndex = 106
        Me.MonthCalendar6.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar6.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar5
        '
        Me.MonthCalendar5.ActiveMonth.Month = 5
        Me.MonthCalendar5.ActiveMonth.Year = 2020
        Me.MonthCalendar5.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar5.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar5.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar5.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar5.Header.MonthSelectors = False
        Me.MonthCalendar5.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar5.ImageList = Nothing
        Me.MonthCalendar5.Location = New System.Drawing.Point(3, 163)
        Me.MonthCalendar5.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar5.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar5.Month.BackgroundImage = Nothing
        Me.MonthCalendar5.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar5.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar5.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar5.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar5.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar5.Name = "MonthCalendar5"
        Me.MonthCalendar5.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar5.SelectTrailingDates = False
        Me.MonthCalendar5.ShowFooter = False
        Me.MonthCalendar5.ShowToday = False
        Me.MonthCalendar5.ShowTrailingDates = False
        Me.MonthCalendar5.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar5.TabIndex = 105
        Me.MonthCalendar5.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar5.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar4
        '
        Me.MonthCalendar4.ActiveMonth.Month = 4
        Me.MonthCalendar4.ActiveMonth.Year = 2020
        Me.MonthCalendar4.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar4.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar4.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar4.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar4.Header.MonthSelectors = False
        Me.MonthCalendar4.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar4.ImageList = Nothing
        Me.MonthCalendar4.Location = New System.Drawing.Point(579, 3)
        Me.MonthCalendar4.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar4.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar4.Month.BackgroundImage = Nothing
        Me.MonthCalendar4.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar4.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar4.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar4.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar4.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar4.Name = "MonthCalendar4"
        Me.MonthCalendar4.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar4.SelectTrailingDates = False
        Me.MonthCalendar4.ShowFooter = False
        Me.MonthCalendar4.ShowToday = False
        Me.MonthCalendar4.ShowTrailingDates = False
        Me.MonthCalendar4.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar4.TabIndex = 104
        Me.MonthCalendar4.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar4.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar3
        '
        Me.MonthCalendar3.ActiveMonth.Month = 3
        Me.MonthCalendar3.ActiveMonth.Year = 2020
        Me.MonthCalendar3.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar3.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar3.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar3.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar3.Header.MonthSelectors = False
        Me.MonthCalendar3.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar3.ImageList = Nothing
        Me.MonthCalendar3.Location = New System.Drawing.Point(387, 3)
        Me.MonthCalendar3.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar3.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar3.Month.BackgroundImage = Nothing
        Me.MonthCalendar3.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar3.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar3.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar3.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar3.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar3.Name = "MonthCalendar3"
        Me.MonthCalendar3.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar3.SelectTrailingDates = False
        Me.MonthCalendar3.ShowFooter = False
        Me.MonthCalendar3.ShowToday = False
        Me.MonthCalendar3.ShowTrailingDates = False
        Me.MonthCalendar3.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar3.TabIndex = 103
        Me.MonthCalendar3.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar3.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar2
        '
        Me.MonthCalendar2.ActiveMonth.Month = 2
        Me.MonthCalendar2.ActiveMonth.Year = 2020
        Me.MonthCalendar2.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar2.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar2.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar2.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar2.Header.MonthSelectors = False
        Me.MonthCalendar2.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar2.ImageList = Nothing
        Me.MonthCalendar2.Location = New System.Drawing.Point(195, 3)
        Me.MonthCalendar2.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar2.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar2.Month.BackgroundImage = Nothing
        Me.MonthCalendar2.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar2.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar2.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar2.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar2.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar2.Name = "MonthCalendar2"
        Me.MonthCalendar2.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar2.SelectTrailingDates = False
        Me.MonthCalendar2.ShowFooter = False
        Me.MonthCalendar2.ShowToday = False
        Me.MonthCalendar2.ShowTrailingDates = False
        Me.MonthCalendar2.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar2.TabIndex = 102
        Me.MonthCalendar2.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar2.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'MonthCalendar1
        '
        Me.MonthCalendar1.ActiveMonth.Month = 1
        Me.MonthCalendar1.ActiveMonth.Year = 2020
        Me.MonthCalendar1.Culture = New System.Globalization.CultureInfo("es-ES")
        Me.MonthCalendar1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MonthCalendar1.Footer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar1.Header.BackColor1 = System.Drawing.Color.RoyalBlue
        Me.MonthCalendar1.Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.MonthCalendar1.Header.MonthSelectors = False
        Me.MonthCalendar1.Header.TextColor = System.Drawing.Color.White
        Me.MonthCalendar1.ImageList = Nothing
        Me.MonthCalendar1.Location = New System.Drawing.Point(3, 3)
        Me.MonthCalendar1.MaxDate = New Date(2030, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar1.MinDate = New Date(2010, 8, 20, 11, 46, 5, 907)
        Me.MonthCalendar1.Month.BackgroundImage = Nothing
        Me.MonthCalendar1.Month.Colors.Selected.BackColor = System.Drawing.Color.Transparent
        Me.MonthCalendar1.Month.Colors.Selected.Border = System.Drawing.Color.Transparent
        Me.MonthCalendar1.Month.Colors.Weekend.BackColor1 = System.Drawing.Color.LightGoldenrodYellow
        Me.MonthCalendar1.Month.DateFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar1.Month.TextFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.SelectionMode = Pabo.Calendar.mcSelectionMode.One
        Me.MonthCalendar1.SelectTrailingDates = False
        Me.MonthCalendar1.ShowFooter = False
        Me.MonthCalendar1.ShowToday = False
        Me.MonthCalendar1.ShowTrailingDates = False
        Me.MonthCalendar1.Size = New System.Drawing.Size(191, 159)
        Me.MonthCalendar1.TabIndex = 101
        Me.MonthCalendar1.Weekdays.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MonthCalendar1.Weeknumbers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        '
        'titulo
        '
        Me.titulo.AutoSize = True
        Me.titulo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.titulo.Location = New System.Drawing.Point(302, 23)
        Me.titulo.Name = "titulo"
        Me.titulo.Size = New System.Drawing.Size(241, 24)
        Me.titulo.TabIndex = 104
        Me.titulo.Text = "Festivos Nacionales SOLVIREL"
        '
        'GroupBox_cnf_horario
        '
        Me.GroupBox_cnf_horario.Controls.Add(Me.periodo_abierto)
        Me.GroupBox_cnf_horario.Controls.Add(Me.max)
        Me.GroupBox_cnf_horario.Controls.Add(Me.Label7)
        Me.GroupBox_cnf_horario.Controls.Add(Me.min)
        Me.GroupBox_cnf_horario.Controls.Add(Me.Label6)
        Me.GroupBox_cnf_horario.Controls.Add(Me.anadir_periodo)
        Me.GroupBox_cnf_horario.Controls.Add(Me.f_fin_periodo)
        Me.GroupBox_cnf_horario.Controls.Add(Me.Label4)
        Me.GroupBox_cnf_horario.Controls.Add(Me.f_ini_periodo)
        Me.GroupBox_cnf_horario.Controls.Add(Me.Label3)
        Me.GroupBox_cnf_horario.Controls.Add(Me.combo_tipos_horas)
        Me.GroupBox_cnf_horario.Controls.Add(Me.Label2)
        Me.GroupBox_cnf_horario.Controls.Add(Me.GroupBox4)
        Me.GroupBox_cnf_horario.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_cnf_horario.Location = New System.Drawing.Point(811, 489)
        Me.GroupBox_cnf_horario.Name = "GroupBox_cnf_horario"
        Me.GroupBox_cnf_horario.Size = New System.Drawing.Size(671, 245)
        Me.GroupBox_cnf_horario.TabIndex = 105
        Me.GroupBox_cnf_horario.TabStop = False
        Me.GroupBox_cnf_horario.Text = "Configuración Horario"
        '
        'periodo_abierto
        '
        Me.periodo_abierto.AutoSize = True
        Me.periodo_abierto.Checked = True
        Me.periodo_abierto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.periodo_abierto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.periodo_abierto.Location = New System.Drawing.Point(375, 173)
        Me.periodo_abierto.Name = "periodo_abierto"
        Me.periodo_abierto.Size = New System.Drawing.Size(89, 20)
        Me.periodo_abierto.TabIndex = 14
        Me.periodo_abierto.Text = "Int. Abierto"
        Me.periodo_abierto.UseVisualStyleBackColor = True
        '
        'max
        '
        Me.max.DecimalPlaces = 2
        Me.max.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.max.Location = New System.Drawing.Point(432, 205)
        Me.max.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.max.Name = "max"
        Me.max.Size = New System.Drawing.Size(84, 22)
        Me.max.TabIndex = 13
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(357, 210)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 16)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Horas Max"
        '
        'min
        '
        Me.min.DecimalPlaces = 2
        Me.min.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.min.Location = New System.Drawing.Point(236, 205)
        Me.min.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.min.Name = "min"
        Me.min.Size = New System.Drawing.Size(84, 22)
        Me.min.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(161, 210)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Horas Min"
        '
        'anadir_periodo
        '
        Me.anadir_periodo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.anadir_periodo.Image = My.Resources.Resources.añadir
        Me.anadir_periodo.Location = New System.Drawing.Point(476, 125)
        Me.anadir_periodo.Name = "anadir_periodo"
        Me.anadir_periodo.Size = New System.Drawing.Size(40, 33)
        Me.anadir_periodo.TabIndex = 9
        Me.anadir_periodo.UseVisualStyleBackColor = True
        '
        'f_fin_periodo
        '
        Me.f_fin_periodo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f_fin_periodo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.f_fin_periodo.Location = New System.Drawing.Point(236, 172)
        Me.f_fin_periodo.Name = "f_fin_periodo"
        Me.f_fin_periodo.Size = New System.Drawing.Size(112, 22)
        Me.f_fin_periodo.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(161, 172)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(40, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "F. Fin"
        '
        'f_ini_periodo
        '
        Me.f_ini_periodo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.f_ini_periodo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.f_ini_periodo.Location = New System.Drawing.Point(236, 142)
        Me.f_ini_periodo.Name = "f_ini_periodo"
        Me.f_ini_periodo.Size = New System.Drawing.Size(182, 22)
        Me.f_ini_periodo.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(161, 142)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 16)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "F. Inicio"
        '
        'combo_tipos_horas
        '
        Me.combo_tipos_horas.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.combo_tipos_horas.FormattingEnabled = True
        Me.combo_tipos_horas.Location = New System.Drawing.Point(236, 107)
        Me.combo_tipos_horas.Name = "combo_tipos_horas"
        Me.combo_tipos_horas.Size = New System.Drawing.Size(182, 24)
        Me.combo_tipos_horas.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(161, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Tipo Hora"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox_dias)
        Me.GroupBox4.Controls.Add(Me.combo_tipos_dias)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(158, 27)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(382, 61)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Tipo Día"
        '
        'GroupBox_dias
        '
        Me.GroupBox_dias.Controls.Add(Me.check_v)
        Me.GroupBox_dias.Controls.Add(Me.check_j)
        Me.GroupBox_dias.Controls.Add(Me.check_x)
        Me.GroupBox_dias.Controls.Add(Me.check_m)
        Me.GroupBox_dias.Controls.Add(Me.check_l)
        Me.GroupBox_dias.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_dias.Location = New System.Drawing.Point(196, 11)
        Me.GroupBox_dias.Name = "GroupBox_dias"
        Me.GroupBox_dias.Size = New System.Drawing.Size(180, 34)
        Me.GroupBox_dias.TabIndex = 107
        Me.GroupBox_dias.TabStop = False
        Me.GroupBox_dias.Visible = False
        '
        'check_v
        '
        Me.check_v.AutoSize = True
        Me.check_v.Checked = True
        Me.check_v.CheckState = System.Windows.Forms.CheckState.Checked
        Me.check_v.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.check_v.Location = New System.Drawing.Point(147, 14)
        Me.check_v.Name = "check_v"
        Me.check_v.Size = New System.Drawing.Size(29, 14)
        Me.check_v.TabIndex = 4
        Me.check_v.Text = "V"
        Me.check_v.UseVisualStyleBackColor = True
        '
        'check_j
        '
        Me.check_j.AutoSize = True
        Me.check_j.Checked = True
        Me.check_j.CheckState = System.Windows.Forms.CheckState.Checked
        Me.check_j.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.check_j.Location = New System.Drawing.Point(113, 14)
        Me.check_j.Name = "check_j"
        Me.check_j.Size = New System.Drawing.Size(28, 14)
        Me.check_j.TabIndex = 3
        Me.check_j.Text = "J"
        Me.check_j.UseVisualStyleBackColor = True
        '
        'check_x
        '
        Me.check_x.AutoSize = True
        Me.check_x.Checked = True
        Me.check_x.CheckState = System.Windows.Forms.CheckState.Checked
        Me.check_x.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.check_x.Location = New System.Drawing.Point(78, 14)
        Me.check_x.Name = "check_x"
        Me.check_x.Size = New System.Drawing.Size(29, 14)
        Me.check_x.TabIndex = 2
        Me.check_x.Text = "X"
        Me.check_x.UseVisualStyleBackColor = True
        '
        'check_m
        '
        Me.check_m.AutoSize = True
        Me.check_m.Checked = True
        Me.check_m.CheckState = System.Windows.Forms.CheckState.Checked
        Me.check_m.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.check_m.Location = New System.Drawing.Point(41, 14)
        Me.check_m.Name = "check_m"
        Me.check_m.Size = New System.Drawing.Size(31, 14)
        Me.check_m.TabIndex = 1
        Me.check_m.Text = "M"
        Me.check_m.UseVisualStyleBackColor = True
        '
        'check_l
        '
        Me.check_l.AutoSize = True
        Me.check_l.Checked = True
        Me.check_l.CheckState = System.Windows.Forms.CheckState.Checked
        Me.check_l.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.check_l.Location = New System.Drawing.Point(7, 14)
        Me.check_l.Name = "check_l"
        Me.check_l.Size = New System.Drawing.Size(28, 14)
        Me.check_l.TabIndex = 0
        Me.check_l.Text = "L"
        Me.check_l.UseVisualStyleBackColor = True
        '
        'combo_tipos_dias
        '
        Me.combo_tipos_dias.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.combo_tipos_dias.FormattingEnabled = True
        Me.combo_tipos_dias.Location = New System.Drawing.Point(6, 21)
        Me.combo_tipos_dias.Name = "combo_tipos_dias"
        Me.combo_tipos_dias.Size = New System.Drawing.Size(184, 24)
        Me.combo_tipos_dias.TabIndex = 11
        '
        'combo_bases
        '
        Me.combo_bases.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.combo_bases.FormattingEnabled = True
        Me.combo_bases.Location = New System.Drawing.Point(289, 32)
        Me.combo_bases.Name = "combo_bases"
        Me.combo_bases.Size = New System.Drawing.Size(144, 24)
        Me.combo_bases.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(173, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Calendario Base"
        '
        'GroupBox_alertas
        '
        Me.GroupBox_alertas.Controls.Add(Me.grid_alertas)
        Me.GroupBox_alertas.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_alertas.Location = New System.Drawing.Point(811, 156)
        Me.GroupBox_alertas.Name = "GroupBox_alertas"
        Me.GroupBox_alertas.Size = New System.Drawing.Size(671, 327)
        Me.GroupBox_alertas.TabIndex = 106
        Me.GroupBox_alertas.TabStop = False
        Me.GroupBox_alertas.Text = "Alertas Calendario"
        '
        'grid_alertas
        '
        Me.grid_alertas.AllowUserToAddRows = False
        Me.grid_alertas.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_alertas.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.grid_alertas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grid_alertas.DefaultCellStyle = DataGridViewCellStyle4
        Me.grid_alertas.Location = New System.Drawing.Point(6, 25)
        Me.grid_alertas.Name = "grid_alertas"
        Me.grid_alertas.RowHeadersVisible = False
        Me.grid_alertas.Size = New System.Drawing.Size(658, 296)
        Me.grid_alertas.TabIndex = 1
        '
        'guardar_calendario
        '
        Me.guardar_calendario.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.guardar_calendario.Image = My.Resources.Resources.save
        Me.guardar_calendario.Location = New System.Drawing.Point(1100, 749)
        Me.guardar_calendario.Name = "guardar_calendario"
        Me.guardar_calendario.Size = New System.Drawing.Size(100, 38)
        Me.guardar_calendario.TabIndex = 10
        Me.guardar_calendario.UseVisualStyleBackColor = True
        '
        'GroupBox_horario
        '
        Me.GroupBox_horario.Controls.Add(Me.grid_horario)
        Me.GroupBox_horario.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_horario.Location = New System.Drawing.Point(28, 568)
        Me.GroupBox_horario.Name = "GroupBox_horario"
        Me.GroupBox_horario.Size = New System.Drawing.Size(771, 219)
        Me.GroupBox_horario.TabIndex = 106
        Me.GroupBox_horario.TabStop = False
        Me.GroupBox_horario.Text = "Horario"
        '
        'grid_horario
        '
        Me.grid_horario.AllowUserToAddRows = False
        Me.grid_horario.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.grid_horario.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grid_horario.DefaultCellStyle = DataGridViewCellStyle5
        Me.grid_horario.Location = New System.Drawing.Point(7, 26)
        Me.grid_horario.Name = "grid_horario"
        Me.grid_horario.RowHeadersVisible = False
        Me.grid_horario.Size = New System.Drawing.Size(760, 187)
        Me.grid_horario.TabIndex = 0
        '
        'GroupBox_cnf_festivos
        '
        Me.GroupBox_cnf_festivos.Controls.Add(Me.Label5)
        Me.GroupBox_cnf_festivos.Controls.Add(Me.radio_exceso)
        Me.GroupBox_cnf_festivos.Controls.Add(Me.radio_centro)
        Me.GroupBox_cnf_festivos.Controls.Add(Me.combo_bases)
        Me.GroupBox_cnf_festivos.Controls.Add(Me.Label1)
        Me.GroupBox_cnf_festivos.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox_cnf_festivos.Location = New System.Drawing.Point(811, 53)
        Me.GroupBox_cnf_festivos.Name = "GroupBox_cnf_festivos"
        Me.GroupBox_cnf_festivos.Size = New System.Drawing.Size(671, 97)
        Me.GroupBox_cnf_festivos.TabIndex = 107
        Me.GroupBox_cnf_festivos.TabStop = False
        Me.GroupBox_cnf_festivos.Text = "Configuración Festivos"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(173, 71)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 16)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Seleccionar Días Festivos:"
        '
        'radio_exceso
        '
        Me.radio_exceso.AutoSize = True
        Me.radio_exceso.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radio_exceso.Location = New System.Drawing.Point(416, 69)
        Me.radio_exceso.Name = "radio_exceso"
        Me.radio_exceso.Size = New System.Drawing.Size(124, 20)
        Me.radio_exceso.TabIndex = 1
        Me.radio_exceso.Text = "Exceso Jornada"
        Me.radio_exceso.UseVisualStyleBackColor = True
        '
        'radio_centro
        '
        Me.radio_centro.AutoSize = True
        Me.radio_centro.Checked = True
        Me.radio_centro.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.radio_centro.Location = New System.Drawing.Point(344, 69)
        Me.radio_centro.Name = "radio_centro"
        Me.radio_centro.Size = New System.Drawing.Size(65, 20)
        Me.radio_centro.TabIndex = 0
        Me.radio_centro.TabStop = True
        Me.radio_centro.Text = "Centro"
        Me.radio_centro.UseVisualStyleBackColor = True
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'BackgroundWorker2
        '
        Me.BackgroundWorker2.WorkerSupportsCancellation = True
        '
        'ReformaCalendarioDetalles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(1487, 803)
        Me.Controls.Add(Me.guardar_calendario)
        Me.Controls.Add(Me.GroupBox_cnf_festivos)
        Me.Controls.Add(Me.GroupBox_horario)
        Me.Controls.Add(Me.GroupBox_alertas)
        Me.Controls.Add(Me.GroupBox_cnf_horario)
        Me.Controls.Add(Me.titulo)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReformaCalendarioDetalles"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ReformaCalendarioDetalles"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox_cnf_horario.ResumeLayout(False)
        Me.GroupBox_cnf_horario.PerformLayout()
        CType(Me.max, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.min, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox_dias.ResumeLayout(False)
        Me.GroupBox_dias.PerformLayout()
        Me.GroupBox_alertas.ResumeLayout(False)
        CType(Me.grid_alertas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_horario.ResumeLayout(False)
        CType(Me.grid_horario, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_cnf_festivos.ResumeLayout(False)
        Me.GroupBox_cnf_festivos.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As Panel
    Friend WithEvents MonthCalendar12 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar11 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar10 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar9 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar8 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar7 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar6 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar5 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar4 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar3 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar2 As Pabo.Calendar.MonthCalendar
    Friend WithEvents MonthCalendar1 As Pabo.Calendar.MonthCalendar
    Friend WithEvents titulo As Label
    Friend WithEvents GroupBox_cnf_horario As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox_alertas As GroupBox
    Friend WithEvents guardar_calendario As Button
    Friend WithEvents anadir_periodo As Button
    Friend WithEvents f_fin_periodo As DateTimePicker
    Friend WithEvents Label4 As Label
    Friend WithEvents f_ini_periodo As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents combo_tipos_horas As ComboBox
    Friend WithEvents combo_bases As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox_dias As GroupBox
    Friend WithEvents check_v As CheckBox
    Friend WithEvents check_j As CheckBox
    Friend WithEvents check_x As CheckBox
    Friend WithEvents check_m As CheckBox
    Friend WithEvents check_l As CheckBox
    Friend WithEvents combo_tipos_dias As ComboBox
    Friend WithEvents grid_alertas As DataGridView
    Friend WithEvents GroupBox_horario As GroupBox
    Friend WithEvents grid_horario As DataGridView
    Friend WithEvents GroupBox_cnf_festivos As GroupBox
    Friend WithEvents radio_exceso As RadioButton
    Friend WithEvents radio_centro As RadioButton
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents max As NumericUpDown
    Friend WithEvents Label7 As Label
    Friend WithEvents min As NumericUpDown
    Friend WithEvents periodo_abierto As CheckBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
End Class
