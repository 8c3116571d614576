' Sign-in (Active Directory) stand-in, not the real directory client: there is no directory here.
' The signed-in account is the operating system's user (Environment.UserName) and its object GUID is
' looked up in the text file "ActiveDirectory.users" of the working folder, one "user=guid" a line.
Imports System.IO
Imports LORVAVEX.PROCNASA.EntityObjects

Namespace PROCNASA.BusinessLayer
    Public Class CLS_ActiveDirectory
        ''' <summary>File of the stand-in's directory, in the working folder.</summary>
        Public Const UsersFile As String = "ActiveDirectory.users"

        ''' <summary>The current user with the GUID the directory file gives, or Nothing when it gives none.</summary>
        Public Shared Function GetCurrentUser() As CLS_ADUser_Info
            Dim userName As String = Environment.UserName
            Dim fileName As String = Path.Combine(Environment.CurrentDirectory, UsersFile)
            If Not File.Exists(fileName) Then Return Nothing
            For Each line As String In File.ReadAllLines(fileName)
                Dim parts As String() = line.Split("="c)
                Dim objectGuid As Guid
                If parts.Length = 2 AndAlso String.Equals(parts(0).Trim, userName, StringComparison.OrdinalIgnoreCase) AndAlso
                   Guid.TryParse(parts(1).Trim, objectGuid) Then
                    Return New CLS_ADUser_Info With {.Guid = objectGuid, .Name = userName}
                End If
            Next
            Return Nothing
        End Function
    End Class
End Namespace
