' A user control that shows books as rows of dtBooks and adds one Boolean grid column for each
' prompt set up for a template. The constructor keeps the template id and the host panel.
' addControl then places the control below the controls already in that panel, sizes it to the
' panel width, builds the prompt columns and adds itself to the panel. addBook appends book rows
' to dtBooks. Any error in a method is shown in a message box rather than raised.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook

Namespace eBOOK
Public Class CTRL_COMMONTEMPLATEPROMPTS
#Region "Atributos"

    Public Sub New(TemplateId As Integer, pnlAreaTrabajo As Panel)
        'inicialización usual del diseñador
        InitializeComponent()

        'Inicialización de propiedades propias
        TemplateId_ = TemplateId
        pnlAreaTrabajo_ = pnlAreaTrabajo

    End Sub
#End Region

#Region "Propiedades"

    Private TemplateId_ As Integer = 0
    Private pnlAreaTrabajo_ As Panel

    Public Property TemplateId() As Integer
        Get
            Return TemplateId_
        End Get
        Set(ByVal Value As Integer)
            TemplateId_ = Value
        End Set
    End Property

#End Region

#Region "Métodos Públicos"

    Public Sub addControl()
        Try
            ' The vertical offset is the panel's control count times this control's height, so
            ' with two controls already present and a height of 150 the control sits at y = 300.
            Me.Location = New System.Drawing.Point(0, getCount() * Me.Height)
            Me.Width = pnlAreaTrabajo_.Width
            Me.loadPrompts()
            pnlAreaTrabajo_.Controls.Add(Me)
        Catch ex As Exception
            MessageBox.Show("Error en la función CTRL_COMMONTEMPLATEPROMPTS.addControl(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub addBook(Book As CLS_BookInfo)
        Try
            If Not Book Is Nothing Then
                Dim row As DataRow
                row = dtBooks.NewRow
                row("CVE_BLOQ") = Book.Id
                row("DES_BLOQ") = Book.Name
                ' New rows start with an empty PROMPT and ANTERIOR set to False.
                row("PROMPT") = ""
                row("ANTERIOR") = False
                dtBooks.Rows.Add(row)
            Else
                MessageBox.Show("No recibí el book a agregar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función CTRL_COMMONTEMPLATEPROMPTS.addBook(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Métodos Privados"

    Private Function getCount() As Integer
        Try
            Dim Ctrl As CTRL_COMMONTEMPLATEPROMPTS
            Dim Count As Integer = 0
            ' Each panel control is cast to this type, so any other kind of control raises an
            ' exception, which is reported and makes the count 0.
            For Each Ctrl In pnlAreaTrabajo_.Controls
                Count += 1
            Next
            Return Count
        Catch ex As Exception
            MessageBox.Show("Error en la función CTRL_COMMONTEMPLATEPROMPTS.getCount(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return 0
        End Try
    End Function
    Private Sub loadPrompts()
        Try
            Dim grdColumn As DataGridBoolColumn
            ' A TemplateId_ of zero or less adds no prompt columns.
            If TemplateId_ > 0 Then
                Dim dt As DataTable = CLS_CONFIGIMPORTEXCEL.getConfigTable2(TemplateId)
                If Not dt Is Nothing Then
                    If dt.Rows.Count > 0 Then
                        For Each row As DataRow In dt.Rows
                            ' The column name is PROMPT plus NUM_DOC, so NUM_DOC 3 gives PROMPT3.
                            ' The grid column's MappingName uses the same name to bind to it.
                            dtBooks.Columns.Add("PROMPT" & row("NUM_DOC"), GetType(Boolean))
                            dtBooks.Columns("PROMPT" & row("NUM_DOC")).DefaultValue = False
                            grdColumn = New DataGridBoolColumn
                            grdColumn.AllowNull = False
                            grdColumn.HeaderText = row("PROMPT").ToString.Trim
                            grdColumn.MappingName = "PROMPT" & row("NUM_DOC")
                            Me.DataGridTableStyle1.GridColumnStyles.Add(grdColumn)
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error en la función frmcommonTemplateConfigv2.loadPrompts(" & ex.TargetSite.Name & "): " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region
End Class
End Namespace
