using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Security;
using System.Security.Cryptography.Pkcs;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Xml.Linq;

namespace ClaimsServer
{
    /// <summary>A refused request: its ShoriKekkaJouhou code, message ID and message.</summary>
    public sealed class Refusal : Exception
    {
        public Refusal(string code, string messageId, string message) : base(message)
        {
            Code = code;
            MessageId = messageId;
        }

        public string Code { get; }

        public string MessageId { get; }
    }

    /// <summary>
    /// Answers the library's processes (NetworkLogic.CallSendShoriJoho, one per ProcessName) from
    /// the records. Each answer is a DataSet named after the process whose tables and columns are
    /// those of the library's typed DataSet for it.
    /// </summary>
    public sealed class LibraryApi
    {
        public const string Success = "0001";
        public const string UserError = "0002";
        public const string FunctionError = "0003";

        // The processes that need no login: the downloads of FileDownloadLogic.GetShiteiFile.
        private static readonly HashSet<string> NoLogin = new HashSet<string>
        {
            "SeikyuuJouhouTeigiFileShutoku", "ManualIchiranShutoku", "ManualFileDownload", "KoushinFileDownload",
        };

        // A claim may be cancelled in these basic states; a cancellation leaves it in the state below.
        private static readonly string[] Cancellable = { "5C01", "5C02", "5C03", "5C04", "5C05" };
        private const string CancelledCode = "5C06";
        private const string CancelledName = "取消済";

        private static readonly Dictionary<string, string> JuryouKakuninJoutai = new Dictionary<string, string>
        {
            { "0", "未受領" }, { "1", "受領済" },
        };

        private readonly Records records;
        private Dictionary<string, string> form;
        private Dictionary<string, string> user;
        private DataSet reply;

        public LibraryApi(Records records)
        {
            this.records = records;
        }

        /// <summary>The reply to one request, or null for a process this server does not know.</summary>
        public DataSet Answer(Dictionary<string, string> request)
        {
            form = request;
            string process = request["processName"];
            reply = new DataSet(process);
            Table("ShoriKekkaJouhou", "KekkaCode", "MessageID", "MessageNaiyou");
            try
            {
                if (!NoLogin.Contains(process))
                {
                    user = Login();
                }
                switch (process)
                {
                    case "ShomeiSoushinStatusShutoku": StatusList(); break;
                    case "ShomeiSoushinTorikeshi": Cancel(); break;
                    case "ShomeiSoushinTorikeshiKekkaShutoku": CancelResults(); break;
                    case "ShomeiSoushinTenkenKekkaShutoku": InspectionResult(); break;
                    case "TsuuchibunshoIchiranShutoku": DocumentList(); break;
                    case "TsuuchibunshoFileDownload": DocumentFile(); break;
                    case "OshiraseIchiranShutoku": NoticeList(); break;
                    case "OshiraseKidokuJouhouKoushin": NoticesRead(); break;
                    case "OshiraseTempuFileDownload": NoticeAttachment(); break;
                    case "SeikyuuJouhouTeigiFileShutoku":
                    case "ManualIchiranShutoku":
                    case "ManualFileDownload":
                    case "KoushinFileDownload": ServedFile(); break;
                    default: return null;
                }
                reply.Tables["ShoriKekkaJouhou"].Rows.Add(Success, "", "");
            }
            catch (Refusal refusal)
            {
                foreach (DataTable table in reply.Tables) table.Rows.Clear();
                reply.Tables["ShoriKekkaJouhou"].Rows.Add(refusal.Code, refusal.MessageId, refusal.Message);
            }
            return reply;
        }

        private Dictionary<string, string> Login()
        {
            return records.User(Optional("userId"), Optional("password"))
                ?? throw new Refusal(UserError, "S1SVM0001E", "ユーザIDまたはパスワードが正しくありません。");
        }

        // 署名送信ステータス取得: the claims of an office, optionally of one month or of given arrival numbers.
        private void StatusList()
        {
            DataTable table = Table("SeikyuuJouhou", "ToutatsuBangou", "ShoriTaishouNengetsu", "KihonStatusCode", "KihonStatusMei",
                "SubStatusCode", "SubStatusMei", "ToutatsuErrorMessageID", "ToutatsuErrorMessage");
            string office = Office();
            string prefecture = Required("todouhukenCode");
            string month = Optional("seikyuuNengetsu");
            string[] numbers = Optional("toutatsuBangouList").Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (var claim in records.Read("claims").OrderBy(c => c["toutatsuBangou"], StringComparer.Ordinal))
            {
                if (claim["jigyoushoBangou"] == office && claim["todouhukenCode"] == prefecture
                    && (month.Length == 0 || claim["seikyuuNengetsu"] == month)
                    && (numbers.Length == 0 || numbers.Contains(claim["toutatsuBangou"])))
                {
                    table.Rows.Add(claim["toutatsuBangou"], claim["seikyuuNengetsu"], claim["kihonStatusCode"], claim["kihonStatusMei"],
                        claim["subStatusCode"], claim["subStatusMei"], claim["errorMessageId"], claim["errorMessage"]);
                }
            }
        }

        // 署名送信取消: records a cancellation request with its own arrival number and changes the claim's state.
        private void Cancel()
        {
            DataTable table = Table("SeikyuuJouhou", "ToutatsuBangou");
            List<Dictionary<string, string>> claims = records.Read("claims");
            Dictionary<string, string> claim = Claim(claims);
            if (!Cancellable.Contains(claim["kihonStatusCode"]))
            {
                throw new Refusal(FunctionError, "S1SVM0005E", "状態「" + claim["kihonStatusMei"] + "」の請求は取消できません。");
            }
            string number = records.NewToutatsuBangou();
            records.Add("cancels", new Dictionary<string, string>
            {
                { "torikeshiToutatsuBangou", number }, { "toutatsuBangou", claim["toutatsuBangou"] },
                { "iraiNichiji", Stamp(DateTime.Now) }, { "kekkaFlag", "1" },
            });
            claim["kihonStatusCode"] = CancelledCode;
            claim["kihonStatusMei"] = CancelledName;
            records.Write("claims", claims);
            table.Rows.Add(number);
        }

        // 署名送信取消結果取得: the recorded cancellations of a claim, each with its result page.
        private void CancelResults()
        {
            DataTable table = Table("ShomeiTorikeshiKekkaJouhou", "TorikeshiToutatsuBangou", "ShomeiTorikeshiKekkaFlag",
                "ShomeiTorikeshiKekkaFileName", "ShomeiTorikeshiKekkaFile");
            Dictionary<string, string> claim = Claim(records.Read("claims"));
            string only = Optional("torikeshiToutatsuBangou");
            foreach (var cancel in records.Read("cancels"))
            {
                if (cancel["toutatsuBangou"] == claim["toutatsuBangou"] && (only.Length == 0 || cancel["torikeshiToutatsuBangou"] == only))
                {
                    table.Rows.Add(cancel["torikeshiToutatsuBangou"], cancel["kekkaFlag"], cancel["torikeshiToutatsuBangou"] + ".html",
                        Convert.ToBase64String(Encoding.UTF8.GetBytes(CancelPage(claim, cancel))));
                }
            }
        }

        // 署名送信点検結果取得: a .zip holding TransmitInfo.txt, made from the claim's record; or a .kcps, an
        // EnvelopedCms (DER) for the certificate that signed the claim (shinsei/<toutatsuBangou>/shomei.cer)
        // holding a zip of that .zip as <toutatsuBangou>.zip. No row while the claim has no result yet.
        private void InspectionResult()
        {
            DataTable table = Table("ShomeiTenkenKekkaJouhou", "ShomeiTenkenKekkaFile", "ShomeiTenkenKekkaFileName");
            Dictionary<string, string> claim = Claim(records.Read("claims"));
            string number = claim["toutatsuBangou"];
            byte[] zip = Zip(new Dictionary<string, byte[]> { { "TransmitInfo.txt", TransmitInfo(claim) } });
            if (claim["tenkenKekka"] == "zip")
            {
                table.Rows.Add(Convert.ToBase64String(zip), number + ".zip");
            }
            else if (claim["tenkenKekka"] == "kcps")
            {
                var kcps = new EnvelopedCms(new ContentInfo(Zip(new Dictionary<string, byte[]> { { number + ".zip", zip } })));
                kcps.Encrypt(new CmsRecipient(new X509Certificate2(ReadFile(records.PathOf("shinsei", number, "shomei.cer")))));
                table.Rows.Add(Convert.ToBase64String(kcps.Encode()), number + ".kcps");
            }
        }

        // 通知文書一覧取得: the documents of an office, optionally of one month or one document number.
        private void DocumentList()
        {
            DataTable table = Table("TsuuchiBunshoJouhou", "TsuuchiBunshoBangou", "ShoruiMei", "ShoriTaishouNengetsu", "DataTypeMei",
                "JuryouKakuninJoutaiCode", "JuryouKakuninJoutaiMei", "ShokuinHakkouNichiji", "JuryouKakuninNichiji");
            string office = Office();
            Required("todouhukenCode");
            string number = Optional("tsuuchiBunshoBangou");
            string month = Optional("seikyuuNengetsu");
            foreach (var document in records.Read("tsuuchi").OrderBy(d => d["tsuuchiBunshoBangou"], StringComparer.Ordinal))
            {
                if (document["jigyoushoBangou"] == office && (number.Length == 0 || document["tsuuchiBunshoBangou"] == number)
                    && (month.Length == 0 || document["shoriTaishouNengetsu"] == month))
                {
                    string state = document["juryouKakuninJoutaiCode"] == "1" ? "1" : "0";
                    table.Rows.Add(document["tsuuchiBunshoBangou"], document["shoruiMei"], document["shoriTaishouNengetsu"], document["dataTypeMei"],
                        state, JuryouKakuninJoutai[state], document["shokuinHakkouNichiji"], document["juryouKakuninNichiji"]);
                }
            }
        }

        // 通知文書ファイルダウンロード: one document's file as it is, several in one .zip; each is then received.
        private void DocumentFile()
        {
            DataTable table = Table("TsuuchiBunshoFileJouhou", "TsuuchiBunshoFile", "TsuuchiBunshoFileName");
            string office = Office();
            List<Dictionary<string, string>> documents = records.Read("tsuuchi");
            var files = new Dictionary<string, byte[]>();
            foreach (string number in Required("tsuuchiBunshoBangouList").Split(','))
            {
                Dictionary<string, string> document = documents.FirstOrDefault(d => d["tsuuchiBunshoBangou"] == number && d["jigyoushoBangou"] == office)
                    ?? throw new Refusal(FunctionError, "S1SVM0004E", "通知文書番号" + number + "の通知文書がありません。");
                files[document["fileName"]] = ReadFile(records.PathOf("tsuuchi", SafeName(document["fileName"])));
                if (document["juryouKakuninJoutaiCode"] != "1")
                {
                    document["juryouKakuninJoutaiCode"] = "1";
                    document["juryouKakuninNichiji"] = Stamp(DateTime.Now);
                }
            }
            records.Write("tsuuchi", documents);
            if (files.Count == 1)
            {
                table.Rows.Add(Convert.ToBase64String(files.Values.First()), files.Keys.First());
            }
            else
            {
                table.Rows.Add(Convert.ToBase64String(Zip(files)), "TsuuchiBunsho_" + Stamp(DateTime.Now) + ".zip");
            }
        }

        // お知らせ一覧取得: the notices for the user's offices (and for everyone) within their period, with the user's read flags.
        private void NoticeList()
        {
            var columns = new List<string> { "OshiraseBangou", "Title", "OshiraseNaiyou", "TeijiKaishibi", "TeijiShuuryoubi",
                "HyoujiYouShiteiNichiji", "ShiteiNichiji", "OshiraseCategoryCode", "OshiraseCategoryMei", "OshiraseSubCategoryMei",
                "ShinchakuJouhouFlag", "SagyouIraiFlag", "KidokuFlag", "OshiraseShikibetsuKubun" };
            for (int i = 1; i <= 5; i++) columns.Add("TenpuFileMei" + i);
            for (int i = 1; i <= 5; i++) columns.Add("TenpuFileSize" + i);
            columns.Add("ShiteiUserCode");
            columns.Add("JigyoushoNo");
            DataTable table = Table("OshiraseJouhou", columns.ToArray());
            Table("OshiraseJouhouShutokuJouhou", "OshiraseJouhouShutokuNichiji").Rows.Add(Stamp(DateTime.Now));
            Table("OshiraseSakujoJouhou", "OshiraseBangou");
            List<Dictionary<string, string>> read = records.Read("kidoku");
            foreach (var notice in VisibleNotices())
            {
                string[] names = Attachments(notice);
                bool isRead = read.Any(k => k["userId"] == user["userId"] && k["oshiraseBangou"] == notice["oshiraseBangou"]
                    && k["hyoujiYouShiteiNichiji"] == notice["hyoujiYouShiteiNichiji"]);
                var values = new List<object> { notice["oshiraseBangou"], notice["title"], notice["naiyou"], notice["teijiKaishibi"],
                    notice["teijiShuuryoubi"], notice["hyoujiYouShiteiNichiji"], notice["shiteiNichiji"], notice["categoryCode"],
                    notice["categoryMei"], notice["subCategoryMei"], notice["shinchakuJouhouFlag"], notice["sagyouIraiFlag"],
                    isRead ? "1" : "0", notice["shikibetsuKubun"] };
                for (int i = 0; i < 5; i++) values.Add(i < names.Length ? names[i] : "");
                for (int i = 0; i < 5; i++)
                {
                    values.Add(i < names.Length ? new FileInfo(records.PathOf("oshirase", notice["oshiraseBangou"], names[i])).Length.ToString() : "0");
                }
                values.Add(notice["shiteiUserCode"].Length == 0 ? "0" : notice["shiteiUserCode"]);
                values.Add(notice["jigyoushoNo"]);
                table.Rows.Add(values.ToArray());
            }
        }

        // お知らせ既読情報更新: "number:display time" pairs, recorded as read by the user.
        private void NoticesRead()
        {
            List<Dictionary<string, string>> read = records.Read("kidoku");
            foreach (string pair in Required("kidokuTaishouOshiraseJouhouList").Split(','))
            {
                string[] parts = pair.Split(':');
                read.RemoveAll(k => k["userId"] == user["userId"] && k["oshiraseBangou"] == parts[0]);
                read.Add(new Dictionary<string, string>
                {
                    { "userId", user["userId"] }, { "oshiraseBangou", parts[0] }, { "hyoujiYouShiteiNichiji", parts.Length > 1 ? parts[1] : "" },
                });
            }
            records.Write("kidoku", read);
        }

        // お知らせ添付ファイルダウンロード: attachment 1 to 5 of a notice the user can see.
        private void NoticeAttachment()
        {
            DataTable table = Table("OshiraseTempFileJouhou", "TempFile");
            string number = Required("oshiraseBangou");
            Dictionary<string, string> notice = VisibleNotices().FirstOrDefault(n => n["oshiraseBangou"] == number)
                ?? throw new Refusal(FunctionError, "S1SVM0004E", "お知らせ番号" + number + "のお知らせがありません。");
            string[] names = Attachments(notice);
            if (!int.TryParse(Required("tenpuFileBangou"), out int index) || index < 1 || index > names.Length)
            {
                throw new Refusal(FunctionError, "S1SVM0006E", "添付ファイル" + form["tenpuFileBangou"] + "が存在しません。");
            }
            table.Rows.Add(Convert.ToBase64String(ReadFile(records.PathOf("oshirase", number, SafeName(names[index - 1])))));
        }

        // 指定ファイル取得: files/<directoryMei>/<fileMei> (or the first file named <fileMei>_… or <fileMei>.…),
        // sent only when newer than koushinNichiji. manual/ManualList.csv is made from the manuals there.
        private void ServedFile()
        {
            DataTable table = Table("DownloadFileJouhou", "DownloadFile", "DownloadFileMei", "KoushinNichiji");
            string folder = records.PathOf("files", SafeName(Optional("directoryMei")));
            string name = SafeName(Required("fileMei"));
            string since = Optional("koushinNichiji");
            byte[] content;
            string updated;
            if (Optional("directoryMei") == "manual" && name == "ManualList.csv")
            {
                content = ManualList(folder, out updated);
            }
            else
            {
                string file = (Directory.Exists(folder) ? Directory.GetFiles(folder) : new string[0])
                    .OrderBy(f => f, StringComparer.Ordinal)
                    .FirstOrDefault(f => Path.GetFileName(f) == name || Path.GetFileName(f).StartsWith(name + "_") || Path.GetFileName(f).StartsWith(name + "."))
                    ?? throw new Refusal(FunctionError, "S1SVM0006E", Optional("directoryMei") + "/" + name + "が存在しません。");
                content = File.ReadAllBytes(file);
                name = Path.GetFileName(file);
                updated = Stamp(File.GetLastWriteTime(file));
            }
            if (since.Length == 0 || string.CompareOrdinal(updated, since) > 0)
            {
                table.Rows.Add(Convert.ToBase64String(content), name, updated);
            }
        }

        // ManualList.csv (Shift_JIS, CRLF between lines): id, name, description, update time, size,
        // one line per file <id>_<name>.<ext> in the manual folder.
        private static byte[] ManualList(string folder, out string updated)
        {
            var lines = new List<string>();
            updated = "";
            foreach (string file in (Directory.Exists(folder) ? Directory.GetFiles(folder) : new string[0]).OrderBy(f => f, StringComparer.Ordinal))
            {
                string baseName = Path.GetFileNameWithoutExtension(file);
                if (Path.GetFileName(file) == "ManualList.csv" || !baseName.Contains("_")) continue;
                string time = Stamp(File.GetLastWriteTime(file));
                lines.Add(string.Join(",", baseName.Substring(0, baseName.IndexOf('_')), baseName.Substring(baseName.IndexOf('_') + 1), "",
                    time, new FileInfo(file).Length.ToString()));
                if (string.CompareOrdinal(time, updated) > 0) updated = time;
            }
            return Encoding.GetEncoding("shift_jis").GetBytes(string.Join("\r\n", lines));
        }

        private IEnumerable<Dictionary<string, string>> VisibleNotices()
        {
            string today = DateTime.Now.ToString("yyyyMMdd", CultureInfo.InvariantCulture);
            string[] offices = Records.Offices(user);
            return records.Read("oshirase").Where(n => (n["jigyoushoNo"].Length == 0 || offices.Contains(n["jigyoushoNo"]))
                && string.CompareOrdinal(n["teijiKaishibi"], today) <= 0 && string.CompareOrdinal(n["teijiShuuryoubi"], today) >= 0);
        }

        private static string[] Attachments(Dictionary<string, string> notice)
        {
            return notice["tenpuFileMei"].Split(new[] { '|' }, StringSplitOptions.RemoveEmptyEntries).Take(5).ToArray();
        }

        /// <summary>The request's office number, refused unless the user may act for it.</summary>
        private string Office()
        {
            string office = Required("jigyoushoBangou");
            if (!Records.Offices(user).Contains(office))
            {
                throw new Refusal(FunctionError, "S1SVM0003E", "事業所番号" + office + "の操作権限がありません。");
            }
            return office;
        }

        /// <summary>The claim of the request's toutatsuBangou, refused unless it is one of the user's offices.</summary>
        private Dictionary<string, string> Claim(List<Dictionary<string, string>> claims)
        {
            string number = Required("toutatsuBangou");
            Dictionary<string, string> claim = claims.FirstOrDefault(c => c["toutatsuBangou"] == number);
            if (claim == null || !Records.Offices(user).Contains(claim["jigyoushoBangou"]))
            {
                throw new Refusal(FunctionError, "S1SVM0004E", "到達番号" + number + "の請求情報がありません。");
            }
            return claim;
        }

        private string Required(string key)
        {
            string value = Optional(key);
            if (value.Length == 0)
            {
                throw new Refusal(UserError, "S1SVM0002E", key + "が設定されていません。");
            }
            return value;
        }

        private string Optional(string key)
        {
            return form.TryGetValue(key, out string value) ? value : "";
        }

        private DataTable Table(string name, params string[] columns)
        {
            var table = new DataTable(name);
            foreach (string column in columns) table.Columns.Add(column, typeof(string));
            reply.Tables.Add(table);
            return table;
        }

        private static string SafeName(string name)
        {
            if (name != Path.GetFileName(name) || name == "..")
            {
                throw new Refusal(UserError, "S1SVM0002E", name + "は正しいファイル名ではありません。");
            }
            return name;
        }

        private static byte[] ReadFile(string path)
        {
            if (!File.Exists(path))
            {
                throw new Refusal(FunctionError, "S1SVM0006E", Path.GetFileName(path) + "が存在しません。");
            }
            return File.ReadAllBytes(path);
        }

        private static string Stamp(DateTime time)
        {
            return time.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture);
        }

        private static byte[] TransmitInfo(Dictionary<string, string> claim)
        {
            var info = new XElement("TransmitInfo", Records.Layout["claims"].Select(c => new XElement(c, claim[c])));
            return Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?>\r\n" + info);
        }

        private static string CancelPage(Dictionary<string, string> claim, Dictionary<string, string> cancel)
        {
            var rows = new[]
            {
                new[] { "取消到達番号", cancel["torikeshiToutatsuBangou"] }, new[] { "到達番号", claim["toutatsuBangou"] },
                new[] { "事業所番号", claim["jigyoushoBangou"] }, new[] { "請求年月", claim["seikyuuNengetsu"] },
                new[] { "取消依頼日時", cancel["iraiNichiji"] }, new[] { "取消結果", cancel["kekkaFlag"] == "1" ? "取消済" : "取消不可" },
            };
            return "<!DOCTYPE html>\r\n<html><head><meta charset=\"utf-8\"><title>取消結果</title></head><body><h1>取消結果</h1><table>\r\n"
                + string.Concat(rows.Select(r => "<tr><th>" + r[0] + "</th><td>" + SecurityElement.Escape(r[1]) + "</td></tr>\r\n"))
                + "</table></body></html>\r\n";
        }

        private static byte[] Zip(Dictionary<string, byte[]> entries)
        {
            var buffer = new MemoryStream();
            using (var zip = new ZipArchive(buffer, ZipArchiveMode.Create, true))
            {
                foreach (var entry in entries)
                {
                    using (Stream stream = zip.CreateEntry(entry.Key).Open()) stream.Write(entry.Value, 0, entry.Value.Length);
                }
            }
            return buffer.ToArray();
        }
    }
}
