Imports LORVAVEX.ESTUDER
Imports LORVAVEX.PROCNASA

''' <summary>The menu, option-file and permission data of the Estuder database.</summary>
<Collection("SqlServer")>
Public Class EstuderDataTests
    ''' <summary>
    ''' Shared fixture for the SqlServer collection; the tests use it for raw SQL through Query and
    ''' for the DataFolder where files are written.
    ''' </summary>
    Private ReadOnly db As SqlServerFixture

    ''' <summary>
    ''' xUnit builds a new instance of this class for every test, so this constructor runs before
    ''' each one and puts the program's global configuration back in place.
    ''' </summary>
    Public Sub New(fixture As SqlServerFixture)
        db = fixture
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
    End Sub

    ''' <summary>
    ''' Creates a menu item whose option and description come from the key: clave "T1" gives "Opción
    ''' T1" and "Descripción de T1". It returns the id from Insert, which the tests use as the new
    ''' row's ID.
    ''' </summary>
    Private Shared Function NewItem(parent As Integer, clave As String, Optional activo As Boolean = True) As Integer
        Dim item As New CLS_ITEMS With {.Parent = parent, .Clave = clave, .Opcion = "Opción " & clave, .Descripcion = "Descripción de " & clave,
                                        .Activo = activo, .Acceso = True, .Permiso = 1, .Sistema = 0}
        Return item.Insert()
    End Function

    <Fact>
    Public Sub MenuItemsInsertUpdateReadAndParentWalk()
        ' A parent of 0 makes a top-level item, and GetPadre_ reports 0 for it later in this test.
        Dim root As Integer = NewItem(0, "T1")
        Dim child As Integer = NewItem(root, "T1.01")
        ' Ids grow with each insert, so the child inserted second gets a larger id than its root.
        Assert.True(child > root)

        ' The description holds an apostrophe, which checks that quoted text survives Update.
        ' Update returns 0 here, and the test requires that.
        Dim item As New CLS_ITEMS With {.ID = child, .Parent = root, .Clave = "T1.01", .Opcion = "Cambiada", .Descripcion = "O'Brien", .Activo = False}
        Assert.Equal(0, item.Update())

        ' GetItemById_ takes the id as a string and returns the raw row, with the dbNIVMEN00
        ' column names OPCION00, DESCRI00 and ACTIVA00.
        Dim row As DataRow = CLS_ITEMS.GetItemById_(child.ToString)
        Assert.Equal("Cambiada", row("OPCION00").ToString)
        Assert.Equal("O'Brien", row("DESCRI00").ToString)
        Assert.False(CBool(row("ACTIVA00")))
        Assert.Equal(child, CInt(CLS_ITEMS.GetItemByClave_("T1.01")("ID")))
        Assert.Equal(root, CLS_ITEMS.GetPadre_(child))
        Assert.Equal(0, CLS_ITEMS.GetPadre_(root))
        ' An id that does not exist also gives 0, the same answer as for a root item, so a caller
        ' cannot tell the two apart from this result.
        Assert.Equal(0, CLS_ITEMS.GetPadre_(999999))
        ' GetMenu_ lists the direct children of the given parent: here there is exactly the one
        ' child.
        Assert.Equal(1, CLS_ITEMS.GetMenu_(root).Rows.Count)
    End Sub

    <Fact>
    Public Sub DeletingAnItemTakesItsSubItemsFilesAndPermissions()
        Dim root As Integer = NewItem(0, "T2")
        Dim child As Integer = NewItem(root, "T2.01")
        ' The file and the permission belong to the child, not to the root that is deleted. This
        ' shows that deleting the root also reaches its sub-items' files and permissions.
        Dim file As New CLS_ITEMS_FILE(child) With {.Archivo = "a.txt", .Tipo = 1, .Opcion = "a", .Descripcion = "a", .Parametros = "", .User = "ADM"}
        file.Insert()
        ' The permission row is inserted with plain SQL so that the delete is checked against a
        ' row it did not create itself.
        db.Query("INSERT INTO dbPERMITMENU (INICPW, ID_ITEM, PERMISO) VALUES ('ADM', " & child & ", 1)")

        Dim item As New CLS_ITEMS With {.ID = root}
        item.Delete()

        ' GetItemById_ returns Nothing, not an empty row, once the item is gone.
        Assert.Null(CLS_ITEMS.GetItemById_(child.ToString))
        Assert.Equal(0, CLS_ITEMS_FILE.GetAllFiles_(child).Rows.Count)
        Assert.Equal(0, db.Query("SELECT * FROM dbPERMITMENU WHERE ID_ITEM=" & child).Rows.Count)
    End Sub

    <Fact>
    Public Sub OptionFilesInsertClearAndRead()
        Dim item As Integer = NewItem(0, "T3")
        ' The bytes include 0 and 255 so the round trip shows that binary content is kept whole
        ' and not cut at a zero byte.
        Dim bytes As Byte() = {1, 2, 3, 0, 255}
        ' Opcion is 40 characters long, while DESCCT01 comes back 30 characters long, so the
        ' stored option text is cut to 30.
        Dim file As New CLS_ITEMS_FILE(item) With {.Archivo = "C:\docs\plano.pdf", .Tipo = 1, .Opcion = New String("x"c, 40),
            .Descripcion = "Plano", .Parametros = "/p", .User = "ADM", .FileLength = bytes.Length, .FileDate = New Date(2024, 5, 6, 7, 8, 9)}
        file.ActualFile = bytes
        file.Insert()

        Dim rows As DataTable = CLS_ITEMS_FILE.GetAllFiles_(item)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(30, rows.Rows(0)("DESCCT01").ToString.Length)
        Assert.Equal(bytes, CType(rows.Rows(0)("FILE01"), Byte()))
        ' With False, GetItemOptions_ lists the options with the type shown as the text from
        ' GetTipoArchivobyId_. It leaves out the FILE01 blob column, so listing options does not
        ' load file contents.
        Dim options As DataTable = CLS_ITEMS.GetItemOptions_(item, False)
        Assert.Equal(CLS_ITEMS.GetTipoArchivobyId_(1), options.Rows(0)("TIPO02").ToString.Trim)
        Assert.False(options.Columns.Contains("FILE01"))

        ' Clear removes every file stored for this item, so the next read is empty.
        file.Clear()
        Assert.Equal(0, CLS_ITEMS_FILE.GetAllFiles_(item).Rows.Count)
    End Sub

    <Fact>
    Public Sub SaveFileWritesTheStoredFileOnceAndOnlyForActiveItems()
        Dim item As Integer = NewItem(0, "T4")
        ' An inactive item gets the same stored file, to show that saveFile skips it.
        Dim inactive As Integer = NewItem(0, "T4B", activo:=False)
        For Each id As Integer In {item, inactive}
            Dim file As New CLS_ITEMS_FILE(id) With {.Archivo = "C:\docs\nota.txt", .Tipo = 1, .Opcion = "n", .Descripcion = "n", .Parametros = "", .User = "ADM", .FileDate = New Date(2024, 1, 2, 3, 4, 5)}
            file.ActualFile = Text.Encoding.ASCII.GetBytes("hola")
            file.Insert()
        Next
        ' saveFile runs with the working directory in the fixture's data folder. The Finally
        ' restores the old directory even if an assertion fails, so later tests keep their usual
        ' directory.
        Dim folder As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = db.DataFolder
        Try
            Dim written As String = MOD_FUNCIONES.saveFile(item)
            ' The written name is the file date formatted as yyyyMMddHHmmss, then the item id,
            ' then the original file name.
            Assert.EndsWith("20240102030405" & item & "nota.txt", written)
            Assert.Equal("hola", System.IO.File.ReadAllText(written))
            ' A second call returns the same path, so the file on disk is reused rather than
            ' written again.
            Assert.Equal(written, MOD_FUNCIONES.saveFile(item))
            ' An inactive item and an unknown id (999999) both give an empty string instead of a
            ' path.
            Assert.Equal("", MOD_FUNCIONES.saveFile(inactive))
            Assert.Equal("", MOD_FUNCIONES.saveFile(999999))
        Finally
            Environment.CurrentDirectory = folder
        End Try
    End Sub

    <Fact>
    Public Sub PermissionsAreSavedFromTheTreeAndUpdatedWhenTheyExist()
        Dim a As Integer = NewItem(0, "T5")
        Dim b As Integer = NewItem(a, "T5.01")
        ' Each node's Tag holds a menu item id, and its Checked state is the permission to save.
        ' The top node has no Tag.
        Dim tree As New TreeView()
        Dim top As TreeNode = tree.Nodes.Add("Menú")
        Dim nodeA As TreeNode = top.Nodes.Add("A")
        nodeA.Tag = a
        nodeA.Checked = True
        Dim nodeB As TreeNode = nodeA.Nodes.Add("B")
        nodeB.Tag = b
        Dim user As New Classes.CLS_USUARIO With {.Iniciales = "PER"}

        ' The first save stores A as granted and B as refused. After the flip, the second save has
        ' to update those two rows, not insert more; the count of 2 below proves that.
        CLS_ESTUDER.SetPermisosMenu(user, tree)
        nodeA.Checked = False
        nodeB.Checked = True
        CLS_ESTUDER.SetPermisosMenu(user, tree)

        ' The initials are passed with a trailing space and the rows saved under "PER" are still
        ' found.
        Dim rows As DataTable = CLS_ESTUDER.GetPermisosMenuByUsuario("PER ")
        Assert.Equal(2, rows.Rows.Count)
        Assert.False(CBool(rows.Select("ID_ITEM=" & a)(0)("PERMISO")))
        Assert.True(CBool(rows.Select("ID_ITEM=" & b)(0)("PERMISO")))
    End Sub

    <Fact>
    Public Sub AgregaOpcionaTodosGrantsEveryUserTheOptionAndItsAncestors()
        Dim a As Integer = NewItem(0, "T6")
        Dim b As Integer = NewItem(a, "T6.01")
        Dim c As Integer = NewItem(b, "T6.01.01")
        Dim users As DataTable = Classes.CLS_USUARIO.GetAllUsuario_()
        Assert.True(users.Rows.Count > 0)
        ' Before the call, the first user already holds a refused (0) permission on the middle
        ' item. Afterwards that row must count once and be granted, not duplicated.
        db.Query("INSERT INTO dbPERMITMENU (INICPW, ID_ITEM, PERMISO) VALUES ('" & users.Rows(0)("INICPW").ToString.Trim & "', " & b & ", 0)")

        ' Starting from the deepest item c, the call walks up through b to a and grants each one
        ' to every user.
        MOD_FUNCIONES.AgregaOpcionaTodos(c)

        For Each id As Integer In {a, b, c}
            Dim rows As DataTable = db.Query("SELECT * FROM dbPERMITMENU WHERE ID_ITEM=" & id)
            ' For each of c, b and a there is exactly one row per user, and every one of them is
            ' granted.
            Assert.Equal(users.Rows.Count, rows.Rows.Count)
            Assert.All(rows.Rows.Cast(Of DataRow), Sub(r) Assert.True(CBool(r("PERMISO"))))
        Next
    End Sub

    <Fact>
    Public Sub ValidateDataBaseNeedsEverySettingAndReachableDatabases()
        ' UseConfig changes global state, so the good configuration is kept here and restored in
        ' the Finally whatever the asserts do.
        Dim good As BusinessLayer.CLS_Config99 = PROCNASA.[GLOBAL].CONFIG
        Try
            Assert.True(MOD_FUNCIONES.validateDataBase_())

            ' A fresh configuration is read from the same application name and folder, then one
            ' setting is blanked. A single empty database name is enough to make validation fail.
            Dim missing As New BusinessLayer.CLS_Config99("Lorvavex", db.DataFolder)
            missing.Read()
            missing.DbPass = ""
            SqlServerFixture.UseConfig(missing)
            Assert.False(MOD_FUNCIONES.validateDataBase_())

            Dim unknown As New BusinessLayer.CLS_Config99("Lorvavex", db.DataFolder)
            unknown.Read()
            ' Every setting is present, but the system database name does not exist on the server,
            ' so validation fails.
            unknown.DbSystem = "NoExiste"
            SqlServerFixture.UseConfig(unknown)
            Assert.False(MOD_FUNCIONES.validateDataBase_())
        Finally
            SqlServerFixture.UseConfig(good)
        End Try
    End Sub
End Class
