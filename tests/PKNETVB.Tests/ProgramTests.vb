' Runs each program's own entry point over the stand-in and the certificate that
' `dotnet dev-certs https` puts into the store; one class, as Console is one per process.
Public Class ProgramTests

    Private Shared Function Run(program As String) As String()
        Dim output As New IO.StringWriter()
        Console.SetIn(New IO.StringReader(""))
        Console.SetOut(output)
        Reflection.Assembly.Load(program).EntryPoint.Invoke(Nothing, Nothing)
        Return output.ToString().Split(Environment.NewLine)
    End Function

    <Fact>
    Public Sub AuthenticationEndsInASession()
        Dim lines = Run("PKNetVBAuthentication")
        Assert.Equal("The challenge was generated", lines(0))
        Assert.NotEmpty(lines(1))
        Assert.Equal("The challenged was signed", lines(2))
        Assert.NotEmpty(lines(3))
        Assert.Equal("The challenge was Authenticated", lines(4))
        Assert.NotEmpty(lines(5))
    End Sub

    <Fact>
    Public Sub SignVerifyShowsTheTextAndItsSigner()
        Dim lines = Run("PKNETVBSignVerify")
        Assert.Equal("This is a sample to show how basic functionnalities are used within PKSuite", lines(0))
        Assert.Equal("1", lines(1))
        Assert.StartsWith("CN=", lines(2))
    End Sub

End Class
