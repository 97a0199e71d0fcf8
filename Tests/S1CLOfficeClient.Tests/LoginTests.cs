/*
 * Drives loginWithoutDialog against a local HttpListener that returns scripted kekkaCode replies.
 * Each case checks the DialogResult, the ErrorCode and how many login requests were sent. The last
 * request body must carry kyouseiLoginFlag=1 only when a warning was followed by a second attempt.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace com.pelvitia.mc.s1.cl.Tests
{
    /// <summary>
    /// Login without a dialog in silent mode: a server reply whose kekkaCode ends in W is a
    /// warning (declined unless /i, then sent again as a forced login), one ending in E an error.
    /// </summary>
    public class LoginTests
    {
        /// <summary>Answers each POST with the next reply and keeps the request bodies.</summary>
        private static List<string> Serve(string url, HttpListener listener, params string[] kekkaCodes)
        {
            // Each body is added before its reply is written, so once the client has read a reply,
            // that request is already in the list.
            List<string> bodies = new List<string>();
            listener.Prefixes.Add(url);
            listener.Start();
            // The thread answers exactly one request per code and then ends. Any extra request
            // from the client would go unanswered.
            new Thread(() =>
            {
                foreach (string code in kekkaCodes)
                {
                    HttpListenerContext context = listener.GetContext();
                    using (StreamReader reader = new StreamReader(context.Request.InputStream))
                    {
                        bodies.Add(reader.ReadToEnd());
                    }
                    byte[] reply = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"UTF-8\"?><result><kekkaCode>" + code
                        + "</kekkaCode><shousaiJouhou><message>msg " + code + "</message></shousaiJouhou></result>");
                    context.Response.ContentLength64 = reply.Length;
                    context.Response.OutputStream.Write(reply, 0, reply.Length);
                    context.Response.Close();
                }
            }) { IsBackground = true }.Start();
            return bodies;
        }

        private static string FreeUrl()
        {
            // Binding to port 0 makes the system pick a free port. The probe is stopped so
            // HttpListener can take that port.
            TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return "http://127.0.0.1:" + port + "/s1/";
        }

        [Theory]
        [InlineData(false, DialogResult.No, "S1XXX0001W", "S1XXX0001W")]
        [InlineData(true, DialogResult.OK, "", "S1XXX0001W", "S1XXX0000I")]
        [InlineData(false, DialogResult.Abort, "S1XXX0002E", "S1XXX0002E")]
        public void ServerWarningAndErrorDecideTheLogin(bool ignoreWarnings, DialogResult expected, string errorCode, params string[] replies)
        {
            // These are static switches on the main control, so they stay set for any later test
            // in the same process.
            S1CLOCMainCtrl.IsSilentMode = true;
            S1CLOCMainCtrl.IsIgnoreMode = ignoreWarnings;
            string url = FreeUrl();
            using (HttpListener listener = new HttpListener())
            using (S1CLOCLoginCtrl login = new S1CLOCLoginCtrl())
            {
                List<string> bodies = Serve(url, listener, replies);
                login.ServletUrl = url;
                login.UserID = "JK00000001";
                login.Password = "pw";

                Assert.Equal(expected, login.loginWithoutDialog());
                // A null ErrorCode is compared as "", which is what the successful row expects.
                Assert.Equal(errorCode, login.ErrorCode ?? "");
                Assert.Equal(replies.Length, bodies.Count);
                // For a single request the flag is present but empty. For two requests the last
                // one carries "1".
                Assert.Contains("kyouseiLoginFlag=" + (replies.Length > 1 ? "1" : ""), bodies[bodies.Count - 1]);
            }
        }
    }
}
