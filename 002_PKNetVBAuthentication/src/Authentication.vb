' Runs one challenge-response round trip through a PKNETLib authentication object and prints each
' result; the steps must run in order because signing consumes the generated challenge and
' authentication consumes the signed response.
Imports System
Imports PKNETLib


Module Authentication

    Sub Main()
        
        Dim Auth As IAuthentication = New AuthenticationClass()
        'Generate Challenge
        Dim Challenge As String = Auth.GenerateChallenge(1, "")
        Console.WriteLine("The challenge was generated")
        Console.WriteLine(Challenge)
        'Sign Challenge
        Dim SignedChallenge As IResponseInfo = Auth.SignChallenge(Challenge, "")
        Console.WriteLine("The challenged was signed")
        Console.WriteLine(SignedChallenge.GetResponse())
        'Authenticate challenged and get the session
        Dim session As ISessionInfo = Auth.Authenticate(SignedChallenge.GetResponse())
        Console.WriteLine("The challenge was Authenticated")
        Console.WriteLine(session.GetSession())

        ' Waits for Enter so the console output stays visible.
        Console.ReadLine()

    End Sub

End Module
