Imports LORVAVEX.PROCNASA.DataAccess

Namespace MINETRA.CoreFoundation.Estuder.BusinessLayer
    Partial Public Class CLS_RibbonConfiguration

        ''' <summary>Adds a page (parentId 0), a group (its page) or a button (its group and menu item); returns its Id.</summary>
        Public Function Insert(ByVal parentId As Integer, ByVal order As Integer, ByVal description As String, ByVal menuOptionId As Integer) As Integer
            ' The INSERT and SELECT @@IDENTITY run as one batch, so the returned scalar is the key
            ' just made for this row. Parents come first: Insert(0, 1, "Inicio", 0) makes a page,
            ' and the id it returns becomes the parentId of a group, whose id is in turn the
            ' parentId of a button.
            Return CInt(CLS_QUERY.Scalar_("INSERT INTO dbRIBBONCONF (PARENTID, [ORDER], DESCRIPTION, MENUOPTIONID) VALUES (@Parent, @Order, @Description, @Option) " &
                                          "SELECT @@IDENTITY", PROCNASA.GLOBAL.CONFIG.EstuderConnectionString,
                                          CLS_QUERY.Param_("@Parent", parentId), CLS_QUERY.Param_("@Order", order),
                                          CLS_QUERY.Param_("@Description", description), CLS_QUERY.Param_("@Option", menuOptionId)))
        End Function

        ''' <summary>
        ''' PARENTID is not in the SET list, so the item stays under its page or group. An id that
        ''' matches no row changes nothing.
        ''' </summary>
        Public Sub Update(ByVal id As Integer, ByVal order As Integer, ByVal description As String, ByVal menuOptionId As Integer)
            CLS_QUERY.Execute_("UPDATE dbRIBBONCONF SET [ORDER]=@Order, DESCRIPTION=@Description, MENUOPTIONID=@Option WHERE ID=@Id",
                               PROCNASA.GLOBAL.CONFIG.EstuderConnectionString, CLS_QUERY.Param_("@Order", order),
                               CLS_QUERY.Param_("@Description", description), CLS_QUERY.Param_("@Option", menuOptionId), CLS_QUERY.Param_("@Id", id))
        End Sub

        ''' <summary>Deletes a page, group or button with what it holds (a page's groups and their buttons).</summary>
        Public Sub Delete(ByVal id As Integer)
            ' Deletes from the bottom up. For page 5 holding group 8 with buttons 12 and 13, the
            ' first statement removes 12 and 13, the second removes 8 and the third removes 5. If
            ' the children went first, the subquery would no longer find 8 and its buttons would
            ' stay. The deletion reaches only two levels, page to button.
            CLS_QUERY.Execute_("DELETE FROM dbRIBBONCONF WHERE PARENTID IN (SELECT ID FROM dbRIBBONCONF WHERE PARENTID=@Id); " &
                               "DELETE FROM dbRIBBONCONF WHERE PARENTID=@Id; DELETE FROM dbRIBBONCONF WHERE ID=@Id",
                               PROCNASA.GLOBAL.CONFIG.EstuderConnectionString, CLS_QUERY.Param_("@Id", id))
        End Sub
    End Class
End Namespace
