Imports PKNETLib
Module SignVerify

    Sub Main()

        '                     ****************** SIMPLE SIGN / VERIFY ********************

        Dim myData As String
        Dim mySignedData As String
        Dim myVerifyInfo As VerifyInfo

        Dim myDataFromSign As String
        Dim signerCount As Integer
        Dim i As Integer

        myData = "This is a sample to show how basic functionnalities are used within PKSuite"

        Dim myPKEnvelope As Envelope

        myPKEnvelope = New Envelope

        ' Sign data
        mySignedData = myPKEnvelope.Sign(myData)

        ' Verify data
        myVerifyInfo = myPKEnvelope.Verify(, mySignedData)

        ' Display data that was signed
        myDataFromSign = myVerifyInfo.GetData()
        Console.WriteLine(myDataFromSign)

        ' Display number of signers of data
        signerCount = myVerifyInfo.GetSignerCount()
        Console.WriteLine(signerCount)

        ' Display all signers of data
        For i = 0 To signerCount - 1 Step 1
            ' Signer indexes run from 0 to signerCount - 1, so a count of zero skips this loop and
            ' prints no names.
            Console.WriteLine(myVerifyInfo.GetSigner(i).getSubjectDN())
        Next

        ' Waits for Enter so the console window stays open long enough to read the output.
        Console.ReadLine()

    End Sub

End Module
'                    ************************************ END SECTION *******************************
