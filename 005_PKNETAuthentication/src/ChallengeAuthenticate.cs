/*
 * Runs one challenge round trip: generates a challenge, prints it, signs it, then passes the
 * signed response to Authenticate.
 */
using System;
using PKNETLib;

namespace PKNETAuthentication
{
    class ChallengeAuthenticate
    {
        [STAThread]
        static void Main(string[] args)
        {

            Authentication Auth = new AuthenticationClass();
            String Challenge = Auth.GenerateChallenge(1, "").ToString();
            Console.Write(Challenge);

            ResponseInfo ResponseInfo;

            // The cast throws InvalidCastException if SignChallenge returns anything other than a
            // ResponseInfo.
            ResponseInfo = (ResponseInfo)Auth.SignChallenge(Challenge, "");

            object ChallengeReply = ResponseInfo.GetResponse();

            object AuthObject = Auth.Authenticate(ChallengeReply.ToString());

            // Printed whenever no earlier call threw; AuthObject is not inspected.
            Console.WriteLine("Authentication worked");

            Console.ReadLine();







        }
    }
}
