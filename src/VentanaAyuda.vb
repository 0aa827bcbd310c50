''' <summary>
''' Shows a help window: a tree of eleven topics and a rich-text box that is rebuilt with formatted
''' Spanish help text each time a topic is clicked. On load the form fills the tree through
''' cargarArbol, then selects the node given by indice and calls the click handler itself, so a
''' topic is visible without user action. The handler clears the box and dispatches on the node's
''' letter prefix to one of the pintar methods. Each of those calls insertarTitulo first, appends
''' its body, then reformats the body range, and some bold key phrases through ponerNegrita. Images
''' enter the box only through insertarImagen, which uses the clipboard and Paste, so the box must
''' stay editable while a page is built.
''' </summary>
Public Class VentanaAyuda

    ''' <summary>
    ''' Index of the tree node to show when the form loads, and it must be set before Load runs to
    ''' have any effect. The value 2 is redirected to node 10, the keyboard-shortcuts topic, so
    ''' topic C cannot be opened this way. Any other value must lie between 0 and 10, otherwise
    ''' Nodes.Item raises an out-of-range exception during Load.
    ''' </summary>
    Public indice As Integer

    Private Sub VentanaAyuda_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' CheckForIllegalCrossThreadCalls is a shared property, so this setting applies to every
        ' control in the process, not only to this form.
        Control.CheckForIllegalCrossThreadCalls = False
        Dim herramientas As Tools = New Tools
        ' Passes this form and its ParentForm to the CenterForm helper of Tools before any content
        ' is built.
        herramientas.CenterForm(Me, Me.ParentForm)

        ' The tree must be filled before the node lookups below, which index into ventanas.Nodes
        ' by position.
        cargarArbol()


        ' Example: indice = 2 selects node 10, 'K-Atajos de teclado'; indice = 7 selects node 7,
        ' 'H-Ventana informes'.
        If indice = 2 Then
            ventanas.SelectedNode = ventanas.Nodes.Item(10)
            ' Setting SelectedNode does not raise NodeMouseClick, which fires only on mouse
            ' clicks, so the handler is called directly with a built event. The handler reads only
            ' e.Node, so the button, click count and coordinates passed here have no effect.
            ventanas_NodeMouseClick(ventanas.Nodes.Item(10), New TreeNodeMouseClickEventArgs(ventanas.Nodes.Item(10), MouseButtons.None, 0, 0, 0))
        Else
            ' Same selection and direct handler call as above, for every index other than 2.
            ventanas.SelectedNode = ventanas.Nodes.Item(indice)
            ventanas_NodeMouseClick(ventanas.Nodes.Item(indice), New TreeNodeMouseClickEventArgs(ventanas.Nodes.Item(indice), MouseButtons.None, 0, 0, 0))


        End If

    End Sub

    ''' <summary>
    ''' Appends the eleven topic nodes without clearing the tree, so a second call would add another
    ''' eleven after the first. The order matters: Load picks nodes by position, with node 10 being
    ''' the shortcuts topic. The handler dispatches on each text's letter prefix and uses the text
    ''' after the first hyphen as the page title.
    ''' </summary>
    Public Sub cargarArbol()

        ' Keep exactly one hyphen in each text. The handler takes Split("-"c)(1), so a title
        ' containing a second hyphen would be cut short at it.
        ventanas.Nodes.Add("A-Ventana login")
        ventanas.Nodes.Add("B-Ventana inicio")
        ventanas.Nodes.Add("C-Ventana picaje de parte individual")
        ventanas.Nodes.Add("D-Ventana picaje de parte múltiple")
        ventanas.Nodes.Add("E-Ventana creación de subasuntos")
        ventanas.Nodes.Add("F-Ventana resumen picajes")
        ventanas.Nodes.Add("G-Ventana creación de calendarios")
        ventanas.Nodes.Add("H-Ventana informes")
        ventanas.Nodes.Add("I-Ventana histórico empleado")
        ventanas.Nodes.Add("J-Ventana configuración de alertas")
        ventanas.Nodes.Add("K-Atajos de teclado")
    End Sub

    ''' <summary>
    ''' Rebuilds the whole help page for the clicked node. The body font is created here and passed
    ''' into the chosen pintar method, which applies it to everything after the title. Titles and
    ''' bold phrases use fonts of their own.
    ''' </summary>
    Private Sub ventanas_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles ventanas.NodeMouseClick

        ' Body font for every page, 11 pt Times New Roman; a new Font object is created on each
        ' click.
        Dim texto As Font = New Font("Times New Roman", 11, FontStyle.Regular, GraphicsUnit.Point)


        ' Clearing first matters. insertarTitulo selects from position 0, and every pintar method
        ' measures its start from the current text length, and both assume an empty box.
        texto_informativo.Clear()
        ' Editing is enabled while the page is built because images are inserted through Paste in
        ' insertarImagen, and a read-only box does not accept pasted content.
        texto_informativo.ReadOnly = False

        ' Prefixes are tested in order and the first match wins. Contains is case-sensitive and
        ' matches anywhere in the text, so each node's text must hold its own letter-plus-hyphen
        ' and none tested earlier. A text that matches no prefix leaves the box empty.
        If e.Node.Text.Contains("A-") Then
            ' Split("-"c)(1) is the text after the first hyphen; for example, 'A-Ventana login'
            ' gives the title 'Ventana login'.
            pintar1(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("B-") Then
            pintar2(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("C-") Then
            pintar3(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("D-") Then
            pintar4(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("E-") Then
            pintar5(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("F-") Then
            pintar6(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("G-") Then
            pintar7(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("H-") Then
            pintar8(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("I-") Then
            pintar9(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("J-") Then
            pintar10(e.Node.Text.Split("-"c)(1), texto)
        ElseIf e.Node.Text.Contains("K-") Then
            pintar11(e.Node.Text.Split("-"c)(1), texto)
        End If

        ' Collapses the selection to position 0. This keeps the last range selected by
        ' ponerNegrita or by the body formatting from staying highlighted, and it puts the caret
        ' at the top of the page.
        texto_informativo.Select(0, 0)
        ' Read-only again once the page is complete, so the user cannot alter the help text.
        texto_informativo.ReadOnly = True

    End Sub

    ''' <summary>
    ''' Scales img to tamañoX by tamañoY pixels and pastes it at the caret, which after AppendText
    ''' is the end of the text. It then sets the alignment of the paragraph holding the caret. It
    ''' takes ownership of img and disposes it, so callers must not use that bitmap afterwards.
    ''' Whatever the user had on the clipboard is replaced and then cleared.
    ''' </summary>
    Private Sub insertarImagen(img As Bitmap, tamañoX As Integer, tamañoY As Integer, aligment As HorizontalAlignment)
        ' Insert the bitmap into the clipboard.
        Using escalada As New Bitmap(img, New Size(tamañoX, tamañoY))
        ' Clipboard.SetImage requires the calling thread to run in a single-threaded apartment.
        Clipboard.SetImage(escalada)
        ' Paste the clipboard contents into the RichTextBox.
        texto_informativo.Paste()
        ' Alignment applies to the whole paragraph at the caret, so a centered image also centers
        ' any text on that same line.
        texto_informativo.SelectionAlignment = aligment

        ' Clear the clipboard.
        Clipboard.Clear()
        End Using
        ' Disposes the caller's original, unscaled bitmap; only the scaled copy made by the Using
        ' block was pasted.
        img.Dispose()
    End Sub

    ''' <summary>
    ''' Bolds the first occurrence of str anywhere in the box at 11 pt. Find searches from the
    ''' start, ignores case because no MatchCase flag is given, and does not require whole words. So
    ''' only the first match changes, and a phrase that also appears earlier, even in the title,
    ''' bolds that earlier spot instead. Callers run this after the body font is applied, since that
    ''' step would otherwise overwrite the bold.
    ''' </summary>
    Private Sub ponerNegrita(str As String)

        Dim textoNegrita As Font = New Font("Times New Roman", 11, FontStyle.Bold, GraphicsUnit.Point)
        texto_informativo.Find(str, RichTextBoxFinds.None)
        texto_informativo.SelectionFont = textoNegrita

    End Sub


    ''' <summary>
    ''' Writes the page title. The box is empty when this runs, so selecting from 0 to the end
    ''' covers only the leading line break and the title. That range gets 14 pt bold, centered
    ''' alignment and an indent of 10.
    ''' </summary>
    Private Sub insertarTitulo(titulo As String)

        Dim textoNegrita As Font = New Font("Times New Roman", 14, FontStyle.Bold, GraphicsUnit.Point)

        Dim start As Integer = 0
        Dim finish As Integer = 0

        ' The leading line break places a blank line above the title.
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(titulo)


        finish = Len(texto_informativo.Text)
        ' Select takes a start and a length; with start 0 and a length equal to the text length,
        ' the selection covers the whole text.
        texto_informativo.Select(start, finish)


        ' Alignment and indent affect every paragraph the selection touches, here the blank first
        ' line and the title line.
        texto_informativo.SelectionFont = textoNegrita
        texto_informativo.SelectionAlignment = HorizontalAlignment.Center
        texto_informativo.SelectionIndent = 10

        ' Three line breaks separate the title from the body. Each pintar method records the text
        ' length right after them as the start of its body, so its later body formatting never
        ' reaches the title.
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)

    End Sub

    ''' <summary>
    ''' Login page: two bulleted items and one closing paragraph, with three small icons pasted
    ''' inline from resources and bold labels at the end.
    ''' </summary>
    Private Sub pintar1(titulo As String, texto As Font)

        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        ' Start of the body, measured after the title and its blank lines; the body font and
        ' alignment are applied from here to the end of the text.
        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana da acceso al programa, en la que debemos escribir: ")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        ' BulletIndent sets the gap between the bullet and its text. SelectionBullet applies to
        ' the paragraph at the caret, so the bullet covers the icon and text that follow, up to
        ' the next line break.
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        ' Icons are 15 by 15 pixels so they sit inline with the 11 pt text. Pasted at the caret,
        ' each one precedes the label appended on the next line.
        Call insertarImagen(My.Resources.user, 15, 15, HorizontalAlignment.Left)
        texto_informativo.AppendText(" Usuario: la primera parte del correo de SOLVIREL. Ejemplo, para 'desarrollo@solvirel.example' el usuario sería 'desarrollo'.")
        texto_informativo.AppendText(vbCrLf)
        ' Turned off after the line break, so the new empty paragraph, which becomes the blank
        ' spacer line, carries no bullet.
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        Call insertarImagen(My.Resources.pass, 15, 15, HorizontalAlignment.Left)
        texto_informativo.AppendText(" Contraseña: la de tu correo de SOLVIREL.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Además, permite seleccionar el entorno en el que vas a usar la aplicación. Entorno de pruebas 'Preproduccion' y entorno de producción 'Produccion'. Pulsando el boton ")
        Call insertarImagen(My.Resources.entorno, 15, 15, HorizontalAlignment.Left)
        texto_informativo.AppendText(" y eligiendo una de las opciones.")
        texto_informativo.AppendText(vbCrLf)

        finish = Len(texto_informativo.Text)
        ' Uses the absolute end position as the length, so the selection runs past the end and is
        ' clipped there. Example: with 20 characters of title area and 300 in total, start is 20
        ' and length 300, so the selection covers characters 20 to 299, which is all of the body
        ' including the pasted icons.
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

        ' Bold is applied last so the body font set above does not overwrite it. The quotes keep
        ' 'Produccion' from matching inside 'Preproduccion'; without them, the case-insensitive
        ' search would first find 'produccion' inside the earlier word.
        Call ponerNegrita("'Preproduccion'")
        Call ponerNegrita("'Produccion'")
        Call ponerNegrita("Usuario")
        Call ponerNegrita("Contraseña")

    End Sub

    ''' <summary>
    ''' Start page: one sentence of body text followed by a centered screenshot scaled to 300 by 200
    ''' pixels.
    ''' </summary>
    Private Sub pintar2(titulo As String, texto As Font)

        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana permite al usuario elegir que es lo que va hacer dentro de la aplicación, para ello pulsar el botón deseado.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)


        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

        ' Collapses the selection to the end before pasting. If the body selection were left in
        ' place, the paste would replace the body text with the image.
        texto_informativo.Select(finish, finish)
        ' Pasted after the body pass so that its center alignment is not reset to Left by the
        ' lines above.
        Call insertarImagen(My.Resources.inicio_form, 300, 200, HorizontalAlignment.Center)

    End Sub

    ''' <summary>
    ''' Individual-entry page: seven plain paragraphs separated by blank lines, formatted in one
    ''' body pass, with no images or bold.
    ''' </summary>
    Private Sub pintar3(titulo As String, texto As Font)

        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        ' Same start measurement as pintar1, taken after the title block.
        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana permite realizar un picaje individual, rellenando los distintos campos necesarios para realizar un picaje.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("La fecha se inicializará con la fecha en la que el usuario realizó su última picada, esta podrá ser modificada a no ser que el usuario la tenga bloqueada mediante los respectivos botones de bloqueo.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("El buscador de empleados permite buscar a un empleado por su código de empleado o por cualquier coincidencia de la cadena de texto escrita con su nombre independientemente del orden. En el momento en el que el resultado de la búsqueda sea inequívoco se seleccionará automáticamente al empleado. Este también tiene un botón a través del cual podemos bloquearlo.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("El buscador de asuntos permite buscar un asunto por cualquier coincidencia de la cadena de texto escrita con su nombre independientemente del orden. En el momento en el que el resultado de la búsqueda sea inequívoco se seleccionará automáticamente el asunto. Además, se cargara un listado con los distintos subasuntos para poder alternar entre ellos y cambiar de subasunto rápidamente. Este también tiene un botón a través del cual podemos bloquearlo.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Dependiendo del tipo de asunto seleccionado y de la fecha nos dejará editar unos determinados tipos de horas. Si el asunto estuviera mal ti`pificado existe un botén para desbloquear todas las horas y permitir su edición.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para guardar el picaje podemos usar el botón o bien pulsar F12. Si se generara alguna alerta dependiendo de nuestra configuración de alertas se avisa o no al usuario.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Esta ventana ofrece también la posibilidad de ver/editar que picajes tiene ya ese día el empleado seleccionado. Al igual que poder ver/editar el último picaje que ha realizado el usuario.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)


        ' Body pass as in pintar1: from start with the full text length as length, so the
        ' selection reaches the end of the text.
        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

    End Sub

    ''' <summary>
    ''' Multiple-entry page: four plain paragraphs separated by blank lines, formatted in one body
    ''' pass.
    ''' </summary>
    Private Sub pintar4(titulo As String, texto As Font)

        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana permite seleccionar varios empleados y varias fechas a los que junto con los datos del asunto y las horas indicados en la ventana de picaje individual generaremos picajes múltiples. Es decir, se le pondrán las mismas horas y mismo asunto a todos los empleados seleccionados en las fechas seleccionadas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para seleccionar los empleados podemos usar los buscadores de centro y empleado que nos irán acotando los posibles empleados, una vez encontrados los deseados chequear los que queramos hacendo click o bien con la barra espaciadora. Estos se irán añadiendo a una lista de donde podremos quitarlos individualmente haciendo doble click sobre cada uno.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para seleccionar las fechas hay que usar el calendario donde seleccionaremos las fechas o rango de fechas deseado, una vez seleccionadas las que queramos se habrán añadido a una lista de donde podremos quitarlas individualmente haciendo doble click sobre cada una.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Desde esta ventana támbien tenemos la posibilidad de crear nuevos calendarios.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)

        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

    End Sub

    ''' <summary>
    ''' Sub-matter creation page: two plain paragraphs, formatted in one body pass.
    ''' </summary>
    Private Sub pintar5(titulo As String, texto As Font)

        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana permite crear nuevos subasuntos.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para crear un nuevo subasunto indicar la mayor información posible de este y darle a crear. Se creará un nuevo subasunto del asunto padre seleccionado en la ventana anterior.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)

        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

    End Sub

    ''' <summary>
    ''' Entry-summary page: three plain paragraphs, formatted in one body pass.
    ''' </summary>
    Private Sub pintar6(titulo As String, texto As Font)
        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana muestra el detalle de los partes de horas filtrados por la ventana de picaje individual y permite seleccionar cuales vamos a modificar o eliminar.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Los filtros que se pueden aplicar en la ventana de picaje individual pueden ser por fechas indicando una fecha concreta o un mes si borramos el campo día o un año si borramos el mes y el día, podemos filtrar un empleado en concreto o todos dejandolo vacío el campo, al igual pasa con los asuntos y también podemos filtrar los pendientes de revisar.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Otra funcionalidad de esta ventana es poder ver todos los partes que han sido eliminados.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)


        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

    End Sub

    ''' <summary>
    ''' Calendar page: three plain paragraphs, formatted in one body pass.
    ''' </summary>
    Private Sub pintar7(titulo As String, texto As Font)
        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana permite crear y modificar los calendarios que definen las horas que un empleado debe justificar para los distintos centros.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para crear un calendario hay que marcar los días festivos sobre el calendario (estos se pondrán en rojo), una vez seleccionados los días festivos hay que definir en la tabla las horas máximas y mínimas por tipo de día y hora. Una vez definido todo esto guardamos en calendario creado.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("También podemos ver o modificar los calendarios creados previamente seleccionándolo de la lista, al seleccionarlo este se cargará.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)

        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

    End Sub

    ''' <summary>
    ''' Reports page: an intro, seven bulleted report descriptions, two closing paragraphs and an
    ''' output folder path, followed by bold report names and the path.
    ''' </summary>
    Private Sub pintar8(titulo As String, texto As Font)
        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana permite generar distintos tipos de informes sobre los partes de horas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        ' Every bullet item below follows the same sequence: bullet on, text, line break, bullet
        ' off, blank line.
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Total horas operarios por centro: este informe muestra el detalle de los picajes de horas que han tenido uno o varios empleados en una o varias fases agrupados por centro, de manera que cada pestaña del excel exportado contiene la información de un centro.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Nóminas y finiquitos: este informe muestra el total de horas agrupadas por tipo de hora de los picajes que han tenido todos los empleados en una o varias fases agrupados por centro, de manera que cada pestaña del excel exportado contiene la información de un centro. Además, en este informe se indica si el empleado está validado, es decir cumple con todas las horas definidas por su calendario, si no lo cumple o si las horas han sido finiquitadas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Horas operarios por días: este informe muestra el detalle de los picajes de horas que han tenido uno o varios empleados en un determinado rango de fechas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Resumen de coste por asunto: este informe muestra el coste de las horas que se han cargado contra las distintas asunto en un determinado rango de fechas.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Partes con alertas: este informe muestra los picajes que generan cualquier tipo de alerta y que están sin resolver.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Partes pdte revisión: este informe muestra los picajes que han sido marcados para ser revisados.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Ficha empleado: este informe muestra la ficha de uno o varios empleados seleccionados, contiene información del empleado y contratos que ha tenido.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Cada tipo de informe tiene habilitadas una serie de opciones que permiten configurar el informe como el usuario quiera, es decir se permiten elegir fechas, empleados, asuntos y centros.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Para generar un informe hay que seleccionar de la lista el tipo de informe deseado, seleccionar las opciones que el ususario quiera y pulsar sobre generar. El resultado será un fichero en formato Excel que se guardara en la siguiente ruta: ")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("'C:\Users\[USUARIO]\Documents\Nobita\Informes'.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)

        ' Body pass over the intro, all bullets and the path; it must run before the bolding
        ' below.
        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

        ' Each name is bolded at its first match, which is its bullet label because none of these
        ' names appears in the intro or the title.
        Call ponerNegrita("Total horas operarios por centro")
        Call ponerNegrita("Nóminas y finiquitos")
        Call ponerNegrita("Horas operarios por días")
        Call ponerNegrita("Resumen de coste por asunto")
        Call ponerNegrita("Partes con alertas")
        Call ponerNegrita("Partes pdte revisión")
        Call ponerNegrita("Ficha empleado")
        ' The search string includes the quotes but not the trailing period, so the period stays
        ' in the body font.
        Call ponerNegrita("'C:\Users\[USUARIO]\Documents\Nobita\Informes'")

    End Sub

    ''' <summary>
    ''' Employee-history page: two plain paragraphs, formatted in one body pass.
    ''' </summary>
    Private Sub pintar9(titulo As String, texto As Font)
        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana muestra el histórico de contratos que ha tenido el empleado buscado.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("El buscador permite buscar a un empleado por su código de empleado o por cualquier coincidencia de la cadena de texto escrita con su nombre independientemente del orden. En el momento en el que el resultado de la búsqueda sea inequívoco se seleccionará automáticamente al empleado.")
        texto_informativo.AppendText(vbCrLf)

        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

    End Sub

    ''' <summary>
    ''' Alert-configuration page: an intro, four bulleted alert levels and a closing paragraph,
    ''' followed by bold level names.
    ''' </summary>
    Private Sub pintar10(titulo As String, texto As Font)
        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        start = Len(texto_informativo.Text)

        texto_informativo.AppendText("Esta ventana permite configurar al usuario un perfil de alertas según se quiera. Los niveles de configuración permitidos están definidos por el responsable del departamento. Los distintos niveles definidos son: ")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)
        ' Same bullet sequence as in pintar8: bullet on, text, line break, bullet off, blank line.
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Nada: en este nivel no hay avisos de alertas de ningún tipo.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Alerta visual: en este nivel se sombreará en rojo los elementos de la interfaz que definen la alerta.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Mensaje de alerta: en este nivel se muestra una ventana que muestra la alerta producida y espera contestacion del usuario. Para continuar con el proceso o no hacer nada.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("Bloqueo: en este nivel no se permite continual al usuario si se ha producido una alerta. Se muestra una ventana con la alerta producida y que en usuario debe aceptar.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText("Por defecto las alertas son configuradas con el nivel 'Mensaje de alerta', si el usuario quiere cambiarlo tiene que elegir el nivel deseado de los desplegables de la tabla.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.AppendText(vbCrLf)

        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

        ' 'Mensaje de alerta' appears twice. Find stops at the first occurrence, the bullet label,
        ' so the mention in the closing paragraph keeps the body font.
        Call ponerNegrita("Nada")
        Call ponerNegrita("Alerta visual")
        Call ponerNegrita("Mensaje de alerta")
        Call ponerNegrita("Bloqueo")

    End Sub
    ''' <summary>
    ''' Shortcut page: twelve bulleted key descriptions with no intro, followed by bold keys and
    ''' actions.
    ''' </summary>
    Private Sub pintar11(titulo As String, texto As Font)
        Dim start As Integer = 0
        Dim finish As Integer

        Call insertarTitulo(titulo)

        ' With no intro, the body begins right at the first bullet.
        start = Len(texto_informativo.Text)

        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F1) Tecla de ayuda en toda la aplicación.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F2) Tecla para bloquear/desbloquear día en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F3) Tecla para bloquear/desbloquear mes en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F4) Tecla para bloquear/desbloquear año en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F5) Tecla para bloquear/desbloquear responsable en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F6) Tecla para bloquear/desbloquear empleado en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F7) Tecla para bloquear/desbloquear asunto en ventana picaje individual.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(F12) Tecla para guardar picaje.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(ENTER y TAB) Teclas para pasar al siguiente campo en las ventanas de picajes.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)

        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(ESC) Tecla para resetear vista en las ventanas de picajes.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(UP) Tecla para incrementar valor en las ventanas de picajes.")
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.SelectionBullet = False
        texto_informativo.AppendText(vbCrLf)
        texto_informativo.BulletIndent = 20
        texto_informativo.SelectionBullet = True
        texto_informativo.AppendText("(DOWN) Tecla para disminuir valor en las ventanas de picajes.")
        texto_informativo.AppendText(vbCrLf)
        ' The last item has no trailing blank line, so the page ends on an empty paragraph without
        ' a bullet.
        texto_informativo.SelectionBullet = False


        ' Body pass over all twelve items; it must come before the bolding below.
        finish = Len(texto_informativo.Text)
        texto_informativo.Select(start, finish)
        texto_informativo.SelectionFont = texto
        texto_informativo.SelectionAlignment = HorizontalAlignment.Left
        texto_informativo.SelectionIndent = 10

        ' Each string is bolded at its first match only. 'F1' matches '(F1)' before '(F12)' later
        ' in the text, 'empleado' matches the F6 line because the F5 line reads 'responsable', and
        ' 'asunto' matches the F7 line. Call order does not matter, since every search starts from
        ' the beginning of the text.
        Call ponerNegrita("F1")
        Call ponerNegrita("ayuda")
        Call ponerNegrita("F2")
        Call ponerNegrita("bloquear/desbloquear día")
        Call ponerNegrita("F3")
        Call ponerNegrita("bloquear/desbloquear mes")
        Call ponerNegrita("F4")
        Call ponerNegrita("bloquear/desbloquear año")
        Call ponerNegrita("F5")
        Call ponerNegrita("empleado")
        Call ponerNegrita("F6")
        Call ponerNegrita("asunto")
        Call ponerNegrita("F12")
        Call ponerNegrita("guardar")
        Call ponerNegrita("ENTER")
        Call ponerNegrita("TAB")
        Call ponerNegrita("siguiente campo")
        Call ponerNegrita("UP")
        Call ponerNegrita("incrementar valor")
        Call ponerNegrita("DOWN")
        Call ponerNegrita("disminuir valor")
        Call ponerNegrita("ESC")
        Call ponerNegrita("resetear vista")

    End Sub

End Class
