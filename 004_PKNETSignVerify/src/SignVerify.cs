using System;

namespace PKNETSignVerify
{
    class SignVerify
    {
        /// <summary>
        /// The PKNET objects are COM components, so the main thread runs in a single-threaded
        /// apartment.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            PKNETLib.Envelope objEnv = new PKNETLib.EnvelopeClass();
            object objIn;
            string strText = "This is a sample text illustrating singing";
            objIn = strText;

            //Create the signed envelope.
            object objEnvIn = objEnv.Sign(objIn, "");
            
            //Add another signature into the enevelope.
            objEnvIn = objEnv.AddSign(null, objEnvIn, "");
            
            //Verify the content
            PKNETLib.VerifyInfo pinfo;
            // Verify returns a plain object, so it is cast to VerifyInfo before the signer count
            // can be read.
            pinfo = (PKNETLib.VerifyInfo)objEnv.Verify(null, objEnvIn);
            
            //Get the number of signatures
            object noOfSigners = pinfo.GetSignerCount();

            System.Console.WriteLine(noOfSigners);
            // Waits for a key press so the console window stays open.
            System.Console.Read();
         }
    }
}
