Imports System.Reflection
Imports LORVAVEX.PROCNASA

''' <summary>Every form and control of the program constructs (designers, resources, base forms).</summary>
<Collection("SqlServer")>
Public Class FormsTests
    ''' <summary>
    ''' xUnit builds this class once per test, so the global configuration is applied before forms
    ''' are constructed.
    ''' </summary>
    Public Sub New(fixture As SqlServerFixture)
        SqlServerFixture.UseConfig(PROCNASA.[GLOBAL].CONFIG)
    End Sub

    <Fact>
    Public Sub EveryFormOfTheProgramCanBeConstructed()
        Dim failures As New List(Of String)
        ' Collects every concrete Control type in the program's assembly that has a public
        ' parameterless constructor. Types that need arguments are skipped and are not covered by
        ' this test.
        Dim forms = GetType(PROCNASA.[GLOBAL]).Assembly.GetTypes().Where(
            Function(t) GetType(Control).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing).ToList()
        ' These two known forms must be in the list, so a filter that matched nothing cannot pass
        ' the test by accident.
        Assert.Contains(forms, Function(t) t.Name = "xESM100010")
        Assert.Contains(forms, Function(t) t.Name = "xEBM100012")
        For Each t As Type In forms
            Try
                ' Each instance is disposed right after it is built, so handles and windows do not
                ' pile up over hundreds of types.
                Using c As Control = CType(Activator.CreateInstance(t), Control)
                End Using
            Catch ex As Exception
                ' Activator.CreateInstance wraps constructor exceptions in
                ' TargetInvocationException, so the inner exception gives the real cause. Failures
                ' are collected instead of thrown, so one run reports every broken form.
                failures.Add(t.FullName & ": " & If(ex.InnerException, ex).ToString)
            End Try
        Next
        Assert.Empty(failures)
    End Sub
End Class
