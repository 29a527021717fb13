using System;
using System.IO;
using System.Reflection;
using Xunit;

// Runs each program's own entry point over the stand-in and the certificate that
// `dotnet dev-certs https` puts into the store; one class, as Console is one per process.
public class ProgramTests
{
    static string[] Run(string program)
    {
        var output = new StringWriter();
        Console.SetIn(new StringReader(""));
        Console.SetOut(output);
        Assembly.Load(program).EntryPoint.Invoke(null, new object[] { new string[0] });
        return output.ToString().Split(Environment.NewLine);
    }

    [Fact]
    public void EncryptDecryptGivesTheSampleBack()
    {
        const string sample = "This is just a sample text to illustrate encryption";
        var lines = Run("PKNETEncryptDecrypt");
        Assert.Equal(sample, lines[0]);
        Assert.NotEqual(sample, lines[1]);
        Assert.Equal(new[] { sample, "the data was successfully deciphered", "" }, lines[2..]);
    }

    [Fact]
    public void SignVerifyCountsTwoSignatures() =>
        Assert.Equal(new[] { "2", "" }, Run("PKNETSignVerify"));

    [Fact]
    public void ChallengeAuthenticates() =>
        Assert.Matches("^.+Authentication worked$", Run("PKNETAuthentication")[0]);
}
