/*
 * Checks the command-line and parameter-file handling of S1CLOCParam and one full client run. Bad
 * argument lists must raise S1CLOCException with the expected code, a parameter file without 団体コード
 * must fail in analyzeParam, and a run on a damaged key file must end with exit code 3 and the
 * matching error ID in the error-information file.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Xml;
using Xunit;

namespace com.pelvitia.mc.s1.cl.Tests
{
    public class ParamTests
    {
        private static readonly string Dir = Path.Combine(Path.GetTempPath(), "S1CLOfficeClient.Tests");

        [Theory]
        [InlineData("S1CLM0030E")]
        [InlineData("S1CLM0031E", "no-such-param.txt")]
        [InlineData("S1CLM0030E", "param.txt", "/i")]
        public void CommandLineIsRejected(string code, params string[] args)
        {
            // Each case rewrites param.txt with an empty root element, so the file exists whatever
            // earlier tests left behind.
            Directory.CreateDirectory(Dir);
            File.WriteAllText(Path.Combine(Dir, "param.txt"), "<起動パラメタ/>");
            // Only the first argument is made a path in the test folder. With no arguments the
            // list stays empty, and the "/i" in the third row is left as it is.
            if (args.Length > 0) args[0] = Path.Combine(Dir, args[0]);

            // The expected codes show that no arguments, or a parameter file followed by "/i",
            // give S1CLM0030E, while a missing parameter file gives S1CLM0031E.
            S1CLOCException e = Assert.Throws<S1CLOCException>(() => new S1CLOCParam(true, Dir).checkCommandLineParam(args));
            Assert.Equal(code, e.Code);
        }

        [Fact]
        public void ParameterFileWithoutPartyCodeIsRejected()
        {
            Directory.CreateDirectory(Dir);
            string param = Path.Combine(Dir, "param.txt");
            File.WriteAllText(param,
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><起動パラメタ>"
                + "<暗号化OFFICE申請ファイル名>Dummy.enc</暗号化OFFICE申請ファイル名>"
                + "<暗号化XMLファイル名>Define.xml.enc</暗号化XMLファイル名>"
                + "<暗号化共通鍵ファイル名>Key.dat</暗号化共通鍵ファイル名>"
                + "<暗号化添付ファイル一覧ファイル名>TargetList.xml.enc</暗号化添付ファイル一覧ファイル名>"
                + "<手続識別子>P1</手続識別子><手続バージョン>1</手続バージョン><OFFICE様式バージョン>1</OFFICE様式バージョン>"
                + "<連携種別>01</連携種別><サーバURL>http://127.0.0.1:1/</サーバURL></起動パラメタ>");
            S1CLOCParam clparam = new S1CLOCParam(true, Dir);
            // The command line itself is accepted here. The rejection must come from analyzeParam,
            // because the file has no 団体コード element, unlike the third test's file.
            clparam.checkCommandLineParam(new[] { param });

            S1CLOCException e = Assert.Throws<S1CLOCException>(() => clparam.analyzeParam());
            Assert.Equal("S1CLM0014E", e.Code);
        }

        [Fact]
        public void ClientRunOnADamagedKeyFileEndsWithTheKeyError()
        {
            Directory.CreateDirectory(Dir);
            // This 48-byte key file is the damaged key the client run must fail on.
            File.WriteAllBytes(Path.Combine(Dir, "Key.dat"), new byte[48]);
            string param = Path.Combine(Dir, "param.txt");
            string errorInfo = Path.Combine(Dir, "ErrorInfo.xml");
            File.WriteAllText(param,
                "<?xml version=\"1.0\" encoding=\"utf-8\"?><起動パラメタ>"
                + "<暗号化OFFICE申請ファイル名>Dummy.enc</暗号化OFFICE申請ファイル名><暗号化XMLファイル名>Define.xml.enc</暗号化XMLファイル名>"
                + "<暗号化共通鍵ファイル名>" + Path.Combine(Dir, "Key.dat") + "</暗号化共通鍵ファイル名>"
                + "<暗号化添付ファイル一覧ファイル名>TargetList.xml.enc</暗号化添付ファイル一覧ファイル名><団体コード>13</団体コード>"
                + "<手続識別子>A</手続識別子><手続バージョン>S001</手続バージョン><OFFICE様式バージョン>0001</OFFICE様式バージョン>"
                + "<連携種別>01</連携種別><サーバURL>http://127.0.0.1:1/</サーバURL>"
                + "<エラー情報出力先ファイル名>" + errorInfo + "</エラー情報出力先ファイル名></起動パラメタ>");

            // Runs the built client under mono in silent mode (/s) from the test output folder,
            // where S1CLOfficeClient.exe is expected to be.
            using (Process client = Process.Start(new ProcessStartInfo("mono", "S1CLOfficeClient.exe \"" + param + "\" /s")
            {
                UseShellExecute = false,
                WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory,
            }))
            {
                client.WaitForExit();
                // Exit code 3 goes with error ID S1CLM0002E, which the client writes to the
                // error-information file named in the parameters.
                Assert.Equal(3, client.ExitCode);
            }
            XmlDocument info = new XmlDocument();
            info.Load(errorInfo);
            Assert.Equal("S1CLM0002E", info.SelectSingleNode("/エラー情報/エラーID").InnerText);
        }
    }
}
