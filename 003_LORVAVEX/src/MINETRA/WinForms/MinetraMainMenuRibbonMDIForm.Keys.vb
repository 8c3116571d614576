Namespace MINETRA.WinForms
    Partial Public Class MinetraMainMenuRibbonMDIForm

        ''' <summary>
        ''' F2: the menu permissions of a user; the eBOOK menu opens the same form for the permissions
        ''' of a position or of a group (mode). The window rebuilds its menus afterwards.
        ''' </summary>
        Public Sub PerformMenuPermitionForm(Optional ByVal mode As Global.LORVAVEX.ESTUDER.xESC100015.PermitionMode = Global.LORVAVEX.ESTUDER.xESC100015.PermitionMode.Usuario)
            Using PermitionForm As New Global.LORVAVEX.ESTUDER.xESC100015
                PermitionForm.Mode = mode
                PermitionForm.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>F6: the eBOOK administration menu, until it is closed.</summary>
        Public Sub PerformeBookForm()
            Using eBookForm As New Global.LORVAVEX.xEBM100012
                eBookForm.ShowDialog(Me)
            End Using
        End Sub

        ''' <summary>Ctrl+R: the pages, groups and buttons of the ribbon (dbRIBBONCONF).</summary>
        Public Sub PerformRibbonConfigurationForm()
            Using RibbonForm As New Global.LORVAVEX.ESTUDER.xESC100016
                RibbonForm.ShowDialog(Me)
            End Using
        End Sub
    End Class
End Namespace
