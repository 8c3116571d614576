Imports System.Drawing
Imports System.Reflection
Imports LORVAVEX.PROCNASA

''' <summary>
''' Answers the modal windows (MessageBox, dialogs) the code under test opens, so none stays open under
''' Xvfb. Every modal window seen is recorded once as "caption: message", and the text of every MessageBox
''' in Messages. The answer function gets each open modal window on every tick and returns True when it
''' dealt with it; the others are closed. An answer that throws (an assertion on the dialog) has its
''' window closed, and Dispose throws the first such error again. With includeNonModal it also takes every
''' new visible form that is not modal (recorded and handed to answer once, when first seen), except the
''' forms open when it starts and those given to LeaveAlone.
''' </summary>
Public NotInheritable Class ModalAnswerer
    Implements IDisposable

    Private ReadOnly m_Timer As New Timer With {.Interval = 50}
    Private ReadOnly m_Answer As Func(Of Form, Boolean)
    Private ReadOnly m_Known As New HashSet(Of Form)
    Private ReadOnly m_Busy As New HashSet(Of Form)
    Private ReadOnly m_IncludeNonModal As Boolean
    Private ReadOnly m_LeftAlone As New HashSet(Of Form)
    Private m_Failure As Exception
    Public ReadOnly Seen As New List(Of String)
    Public ReadOnly Messages As New List(Of String)

    Public Sub New(Optional answer As Func(Of Form, Boolean) = Nothing, Optional includeNonModal As Boolean = False)
        m_Answer = answer
        m_IncludeNonModal = includeNonModal
        If includeNonModal Then m_LeftAlone.UnionWith(Application.OpenForms.Cast(Of Form))
        AddHandler m_Timer.Tick, AddressOf Tick
        m_Timer.Start()
    End Sub

    ''' <summary>A form the test opens itself: neither recorded nor answered.</summary>
    Public Sub LeaveAlone(f As Form)
        m_LeftAlone.Add(f)
    End Sub

    Private Shared Function TextField(f As Form) As FieldInfo
        Return f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>Whether f is a MessageBox (Mono's message box form, which keeps its text in msgbox_text).</summary>
    Public Shared Function IsMessageBox(f As Form) As Boolean
        Return TextField(f) IsNot Nothing
    End Function

    ''' <summary>The text of a MessageBox; "" for other forms.</summary>
    Public Shared Function Message(f As Form) As String
        Dim field As FieldInfo = TextField(f)
        Return If(field Is Nothing, "", CStr(field.GetValue(f)))
    End Function

    ''' <summary>Answers a MessageBox OK, or Yes for a question (its text starts with "¿"); False for other forms.</summary>
    Public Shared Function AnswerOkOrYes(f As Form) As Boolean
        If Not IsMessageBox(f) Then Return False
        f.DialogResult = If(Message(f).StartsWith("¿"), DialogResult.Yes, DialogResult.OK)
        Return True
    End Function

    ''' <summary>Accepts the row of an F4 lookup whose column holds value; cancels the lookup when there is none (or no column).</summary>
    Public Shared Sub Pick(lookup As Forms.Generic.FRM_AyudaF4, column As String, value As String)
        Dim row As DataGridViewRow = If(String.IsNullOrEmpty(column), Nothing, lookup.grdLista.Rows.Cast(Of DataGridViewRow).FirstOrDefault(
            Function(r) DirectCast(r.DataBoundItem, DataRowView)(column).ToString.Trim = value))
        If row Is Nothing Then
            lookup.btnCancelar.PerformClick()
        Else
            lookup.grdLista.CurrentCell = row.Cells(0)
            lookup.btnAceptar.PerformClick()
        End If
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If f.IsDisposed OrElse Not f.Visible OrElse m_Busy.Contains(f) OrElse m_LeftAlone.Contains(f) Then Continue For
            ' A form that is not modal has no loop waiting on an answer: it is taken once, when first seen.
            If Not f.Modal AndAlso (Not m_IncludeNonModal OrElse m_Known.Contains(f)) Then Continue For
            If m_Known.Add(f) Then
                Seen.Add(f.Text & ": " & Message(f))
                If IsMessageBox(f) Then Messages.Add(Message(f))
            End If
            m_Busy.Add(f)
            ' Answered from the dialog's own message loop, not inside this tick: an answer may open
            ' another modal window (a message after Aceptar), which the next ticks answer in turn.
            Dim dialog As Form = f
            f.BeginInvoke(New MethodInvoker(Sub()
                                                Try
                                                    If Not dialog.IsDisposed AndAlso (m_Answer Is Nothing OrElse Not m_Answer(dialog)) Then dialog.Close()
                                                Catch ex As Exception
                                                    If m_Failure Is Nothing Then m_Failure = ex
                                                    If Not dialog.IsDisposed Then dialog.Close()
                                                Finally
                                                    m_Busy.Remove(dialog)
                                                End Try
                                            End Sub))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        m_Timer.Dispose()
        If m_Failure IsNot Nothing Then Throw New Exception("Error en un diálogo", m_Failure)
    End Sub
End Class

''' <summary>
''' A user of the main window with its data in the stand-in databases, as the start and the administration
''' leave them: menu items (dbNIVMEN00) granted to the user, to its position and to its group, one denied;
''' an option icon; ribbon pages and groups; shortcuts; a pending alert; a permission to the project.
''' gUsuario is that user and CONFIG.ProjectCode the project. Dispose removes it all.
''' </summary>
Public NotInheritable Class MainWindowData
    Implements IDisposable

    Private ReadOnly db As SqlServerFixture
    Public ReadOnly Login As String
    Public ReadOnly Password As String = "clave"
    Public ReadOnly Iniciales As String
    Public ReadOnly Puesto As Integer
    Public ReadOnly Grupo As Integer
    Public ReadOnly Project As Integer
    ''' <summary>Menu items: Ventas (folder, user) > Facturas (user, icon), Clientes (denied); Compras (folder, position) > Pedidos (position); Reportes (group).</summary>
    Public Ventas, Facturas, Clientes, Compras, Pedidos, Reportes As Integer
    Private ReadOnly m_Items As New List(Of Integer)
    Private ReadOnly m_RibbonRows As New List(Of Integer)

    Public Sub New(fixture As SqlServerFixture, code As String, Optional nivel As Integer = 2)
        db = fixture
        Login = "U" & code
        Iniciales = "I" & code
        Puesto = 9000 + CInt(Val(code))
        Grupo = 9500 + CInt(Val(code))
        Project = 700 + CInt(Val(code))
        SqlServerFixture.UseConfig([GLOBAL].CONFIG)
        [GLOBAL].CONFIG.ProjectCode = Project
        Dim pass As String = [GLOBAL].CONFIG.PassConnectionString
        db.Query($"INSERT INTO dbUSUARIOS (LOGINPW, PASSPW, NOMBREPW, NIVELPW, INICPW, PUESTOPW, GRUPOPW, SESIONESPW) VALUES ('{Login}', '{Password}', 'Usuario {code}', {nivel}, '{Iniciales}', {Puesto}, {Grupo}, 0)", pass)
        db.Query($"INSERT INTO dbPERMITPROY (INICPW, ID_PROYECTO) VALUES ('{Iniciales}', {Project})", pass)

        Ventas = Item(0, "01", "Ventas", False, "VENTAS")
        Facturas = Item(Ventas, "01.01", "Facturas", True, "VENTAS")
        Clientes = Item(Ventas, "01.02", "Clientes", True, "VENTAS")
        Compras = Item(0, "02", "Compras", False, "COMPRAS")
        Pedidos = Item(Compras, "02.01", "Pedidos", True, "COMPRAS")
        Reportes = Item(0, "03", "Reportes", True, "")
        Grant("dbPERMITMENU", "INICPW", $"'{Iniciales}'", Ventas, Facturas)
        db.Query($"INSERT INTO dbPERMITMENU (INICPW, ID_ITEM, PERMISO) VALUES ('{Iniciales}', {Clientes}, 0)")
        Grant("dbPERMITPUESTO", "PUESTOPW", Puesto.ToString, Compras, Pedidos)
        Grant("dbPERMITGRUPO", "GRUPOPW", Grupo.ToString, Reportes)
        CLS_QUERY_Execute("INSERT INTO dbDBFILE01 (IDPADRE01, TIPO01, ARCHIVO01, DESCCT01, ICONO01, FHAALTA01) VALUES (@Id, 3, 'facturas.exe', 'Facturas', @Icono, getdate())",
                          Facturas, Png(Color.Red))
        CLS_QUERY_Execute("INSERT INTO dbDBFILE01 (IDPADRE01, TIPO01, ARCHIVO01, DESCCT01, FHAALTA01) VALUES (@Id, 3, 'pedidos.exe', 'Pedidos', getdate())", Pedidos, Nothing)

        ' Ribbon: Inicio > Ventas (Facturas, Clientes) and Catálogos (Clientes only: hidden); Vacía (hidden); Compras > Pedidos.
        Dim inicio As Integer = Ribbon(0, 1, "Inicio", 0)
        Dim grupoVentas As Integer = Ribbon(inicio, 1, "Ventas", 0)
        Ribbon(grupoVentas, 1, "", Facturas)
        Ribbon(grupoVentas, 2, "", Clientes)
        Ribbon(Ribbon(inicio, 2, "Catálogos", 0), 1, "", Clientes)
        Ribbon(Ribbon(Ribbon(0, 2, "Vacía", 0), 1, "Grupo", 0), 1, "", Clientes)
        Ribbon(Ribbon(Ribbon(0, 3, "Compras", 0), 1, "Pedidos", 0), 1, "", Pedidos)

        db.Query($"INSERT INTO dbACCESODIRECTO (NOMBRE, DESCRIPCION, ARCHIVO, FILENAME, IDFILE, USUARIO) VALUES ('Mis facturas', 'Abre facturas', '', '', {Facturas}, '{Login}')")
        db.Query($"INSERT INTO dbACCESODIRECTO (NOMBRE, DESCRIPCION, ARCHIVO, FILENAME, IDFILE, USUARIO) VALUES ('De otro usuario', 'x', '', '', {Facturas}, 'OTRO{code}')")
        db.Query($"INSERT INTO dbALERTAS_CONF (DESCRIPCION, INICPW, FECHA) VALUES ('Revisar el cierre {code}', '{Iniciales}', getdate() - 1)", [GLOBAL].CONFIG.SystemConnectionString)

        [GLOBAL].gUsuario = Classes.CLS_USUARIO.GetUsuarioByLogin_(Login)
    End Sub

    Private Function Item(parent As Integer, clave As String, opcion As String, executable As Boolean, program As String) As Integer
        Dim id As Integer = CInt(db.Query($"INSERT INTO dbNIVMEN00 (IDPADRE00, CLAVES00, OPCION00, DESCRI00, ACTIVA00, ACCESO00, PERMIT00, SISTEM00, PROGRAMA00) " &
                                          $"VALUES ({parent}, '{Login}.{clave}', '{opcion}', 'Descripción de {opcion}', {If(executable, 1, 0)}, 1, 0, 0, '{program}'); SELECT @@IDENTITY AS ID").Rows(0)(0))
        m_Items.Add(id)
        Return id
    End Function

    Private Sub Grant(table As String, keyColumn As String, key As String, ParamArray items As Integer())
        For Each id As Integer In items
            db.Query($"INSERT INTO {table} ({keyColumn}, ID_ITEM, PERMISO) VALUES ({key}, {id}, 1)")
        Next
    End Sub

    Private Function Ribbon(parent As Integer, order As Integer, description As String, menuOption As Integer) As Integer
        Dim id As Integer = CInt(db.Query($"INSERT INTO dbRIBBONCONF (PARENTID, [ORDER], DESCRIPTION, MENUOPTIONID) VALUES ({parent}, {order}, '{description}', {menuOption}); SELECT @@IDENTITY AS ID").Rows(0)(0))
        m_RibbonRows.Add(id)
        Return id
    End Function

    Private Shared Sub CLS_QUERY_Execute(sql As String, id As Integer, icon As Byte())
        PROCNASA.DataAccess.CLS_QUERY.Execute_(sql, [GLOBAL].CONFIG.EstuderConnectionString,
                                               PROCNASA.DataAccess.CLS_QUERY.Param_("@Id", id), New SqlClient.SqlParameter("@Icono", SqlDbType.VarBinary) With {.Value = If(icon, DBNull.Value)})
    End Sub

    Public Shared Function Png(color As Color) As Byte()
        Using b As New Bitmap(32, 32), g As Graphics = Graphics.FromImage(b), ms As New MemoryStream
            g.Clear(color)
            b.Save(ms, Imaging.ImageFormat.Png)
            Return ms.ToArray
        End Using
    End Function

    ''' <summary>Opens the main window (its Load runs in Show) and lets it settle.</summary>
    Public Shared Function Open() As xESM100010
        Dim w As New xESM100010
        w.Show()
        Pump()
        Return w
    End Function

    ''' <summary>
    ''' Application.Exit leaves a quit message that would end the next message loop (the next modal dialog)
    ''' at once; a throw-away modal loop takes it.
    ''' </summary>
    Public Shared Sub TakeQuitMessage()
        Using drain As New Form With {.ShowInTaskbar = False, .Size = New Size(1, 1)}
            AddHandler drain.Shown, Sub() drain.BeginInvoke(New MethodInvoker(AddressOf drain.Close))
            drain.ShowDialog()
        End Using
    End Sub

    ''' <summary>Raises a control's KeyDown as the key would (the window's keys, F4 in the lookups' boxes).</summary>
    Public Shared Sub PressKey(control As Control, key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {New KeyEventArgs(key)})
        Application.DoEvents()
    End Sub

    Public Shared Sub Pump(Optional times As Integer = 5)
        For i As Integer = 1 To times
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>Closes the window without the log-out (its handlers off) and the alerts it left.</summary>
    Public Shared Sub Close(w As xESM100010)
        If w IsNot Nothing AndAlso Not w.IsDisposed Then
            w.bEnableEvents = False
            w.Close()
            w.Dispose()
        End If
        For Each f As Form In Application.OpenForms.OfType(Of DevExpress.XtraBars.Alerter.AlertForm).ToList
            f.Close()
        Next
        Pump()
    End Sub

    ''' <summary>The captions of the application menu tree, nested with two spaces, with "(off)" for disabled entries.</summary>
    Public Shared Function MenuTree(w As xESM100010) As List(Of String)
        Dim lines As New List(Of String)
        AddLinks(lines, w.MainApplicationMenu.ItemLinks, "")
        Return lines
    End Function

    Private Shared Sub AddLinks(lines As List(Of String), links As DevExpress.XtraBars.BarItemLinkCollection, indent As String)
        For Each link As DevExpress.XtraBars.BarItemLink In links
            lines.Add(indent & link.Item.Caption & If(link.Item.Enabled, "", " (off)"))
            Dim sub_ As DevExpress.XtraBars.BarSubItem = TryCast(link.Item, DevExpress.XtraBars.BarSubItem)
            If sub_ IsNot Nothing Then AddLinks(lines, sub_.ItemLinks, indent & "  ")
        Next
    End Sub

    Public Function BitacoraOf(text As String) As Integer
        Return db.Query($"SELECT * FROM dbBITACORA WHERE IDUSUARIO = {[GLOBAL].gUsuario.ID} AND DESCRIPCION = '{text}'").Rows.Count
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim pass As String = [GLOBAL].CONFIG.PassConnectionString
        For Each id As Integer In m_Items
            db.Query($"DELETE FROM dbDBFILE01 WHERE IDPADRE01 = {id}; DELETE FROM dbPERMITMENU WHERE ID_ITEM = {id}; DELETE FROM dbPERMITPUESTO WHERE ID_ITEM = {id}; DELETE FROM dbPERMITGRUPO WHERE ID_ITEM = {id}; DELETE FROM dbNIVMEN00 WHERE ID = {id}")
        Next
        For Each id As Integer In m_RibbonRows
            db.Query($"DELETE FROM dbRIBBONCONF WHERE ID = {id}")
        Next
        db.Query($"DELETE FROM dbACCESODIRECTO WHERE USUARIO IN ('{Login}', 'OTRO{Login.Substring(1)}')")
        db.Query($"DELETE FROM dbALERTAS_CONF WHERE INICPW = '{Iniciales}'; DELETE FROM dbSATELITES; DELETE FROM dbPRODUCTOS", [GLOBAL].CONFIG.SystemConnectionString)
        db.Query($"DELETE FROM dbUSUARIOS WHERE INICPW = '{Iniciales}'; DELETE FROM dbPERMITPROY WHERE INICPW = '{Iniciales}'", pass)
        [GLOBAL].gUsuario = Nothing
        [GLOBAL].CONFIG.ProjectCode = 0
    End Sub
End Class
