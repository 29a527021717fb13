using System;

using PKNETLib;

namespace PKNETEncryptDecrypt
{
    /// <summary>
    /// Encrypts a sample text for one certificate from the store, then decrypts it with the same
    /// envelope and prints each stage.
    /// </summary>
    class EncryptDecrypt
    {
        /// <summary>
        /// The COM objects below are created and called on this single-threaded apartment thread.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            CertManager certMgr = new CertManagerClass();
            object[] list;

            //get available certificate serial numbers
            list = (object[])certMgr.GetList(1);

            //choose first available certificate
            string serialno = list[0].ToString();

            //create Envelope instance
            Envelope cryptoEnvelope = new EnvelopeClass();

            //object declarations
            object plainText;
            object cipherText;
            object decipherText;

            string[] SNarray;

            //declare conversion variable
            string plainTextString;

            //initialise data
            string msg = "This is just a sample text to illustrate encryption";
            // The envelope methods take and return object, so the text is passed as object.
            plainText = msg;
            // Cipher takes an array of recipient serial numbers; this run uses only the one chosen
            // certificate.
            SNarray = new string[] { serialno };

            //print out plaintext
            Console.WriteLine(plainText.ToString());

            //encrypt with array containing the serialnos of recipients
            cipherText = cryptoEnvelope.Cipher(plainText, SNarray);
            Console.WriteLine(cipherText.ToString());

            //decrypt using same instance
            decipherText = cryptoEnvelope.Decipher(cipherText);

            //typecast object into string
            plainTextString = (string)decipherText;

            //print out deciphered text
            Console.WriteLine(plainTextString);
            Console.WriteLine("the data was successfully deciphered");

            // Waits for Enter so the console window stays open to show the output.
            Console.ReadLine();

        }


    }
}
