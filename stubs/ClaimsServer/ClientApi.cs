// The sending client's verbs (S1CLOfficeClient, form field uji.verb), part of the claims server
// stand-in. A session starts with doMSShinseiCheck (cookie JSESSIONID) and goes through login
// (doMSShinseiAuth), the signed claim (doMSShinseiSend, multipart), the correspondence text
// (doMSShinseiTsuushinran), the submission (doMSShinseiKakunin: the claim is recorded in claims.tsv
// with a new arrival number), the arrival page (doMSShinseiToutatsu) and the end (doMSShinseiShuuryou).
// Replies are XML: kekkaCode (…I success, …W warning, …E error), shousaiCode, errorCode,
// toutatsuBangou and shousaiJouhou (message and the verb's details, gamenHtml as one line of Base64).
// The one procedure is 手続識別子 A, 手続バージョン S001 (the library's). By kind (連携種別): 01-03 log in
// by user ID, 04 (letter of proxy) by an inquiry number, the arrival number of a recorded claim, 05
// (correction of a claim) by user ID with the mail screen; 01 with an arrival number is the client's
// 06 (correction input). Every kind needs a signature, 02 also a letter of proxy. A user ID logged in
// by another unfinished session is a warning, and a forced login takes that session over.
// A recorded claim keeps what was sent in shinsei/<toutatsuBangou>/: the signed document
// (ApplicationDocument.xml), the attachments and letter of proxy under the names the client sent,
// the correspondence text (tsuushinran.txt) and the signing certificate (shomei.cer, DER).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.Linq;

namespace ClaimsServer
{
    public sealed class ClientApi
    {
        // The one procedure this server knows (the library's 手続識別子 and 手続バージョン).
        private const string Procedure = "A";
        private const string ProcedureVersion = "S001";
        private const string ProcedureName = "介護給付費等請求";
        private static readonly string[] Kinds = { "01", "02", "03", "04", "05" };
        // A login is "in use" by a session that has not ended nor submitted, for this long after its last request.
        private static readonly TimeSpan InUse = TimeSpan.FromMinutes(10);

        private sealed class Session
        {
            public string Kind;
            public string Target;
            public Dictionary<string, string> User;
            public XmlDocument Document;
            public X509Certificate2 Signer;
            public Dictionary<string, (string Name, byte[] Data)> Files;
            public string Tsuushinran;
            public string Number;
            public string Nichiji;
            public DateTime Seen;
            public bool Ended;
        }

        private readonly Records records;
        private readonly Dictionary<string, Session> sessions = new Dictionary<string, Session>();
        private Dictionary<string, string> form;
        private Session session;

        public ClientApi(Records records)
        {
            this.records = records;
        }

        /// <summary>Answers one request of the client (its form fields, and the files of a multipart request); returns the kekkaCode.</summary>
        public string Answer(HttpListenerContext context, Dictionary<string, string> request, Dictionary<string, (string Name, byte[] Data)> files)
        {
            form = request;
            string verb = form["uji.verb"];
            var reply = new XElement("response", new XElement("kekkaCode", "S1SVM0000I"));
            var details = new XElement("shousaiJouhou", new XElement("message", ""));
            try
            {
                if (verb == "doMSShinseiCheck")
                {
                    string id = Guid.NewGuid().ToString("N");
                    sessions[id] = session = new Session();
                    context.Response.AppendHeader("Set-Cookie", "JSESSIONID=" + id + "; Path=/");
                }
                else
                {
                    Match cookie = Regex.Match(context.Request.Headers["Cookie"] ?? "", "JSESSIONID=([0-9a-f]+)");
                    if (!cookie.Success || !sessions.TryGetValue(cookie.Groups[1].Value, out session) || session.Ended)
                    {
                        throw new Refusal("", "S1SVM0009E", "セッションが無効です。最初からやり直してください。");
                    }
                }
                session.Seen = DateTime.Now;
                switch (verb)
                {
                    case "doMSShinseiCheck": Check(reply, details); break;
                    case "doMSShinseiAuth": Login(); break;
                    case "doMSShinseiSend": Send(files, details); break;
                    case "doMSShinseiTsuushinran": RequireLogin(); session.Tsuushinran = Optional("tsuushinran"); break;
                    case "doMSShinseiKakunin": Submit(reply, details); break;
                    case "doMSShinseiToutatsu": Arrival(reply, details); break;
                    case "doMSShinseiShuuryou": session.Ended = true; break;
                    default: throw new Refusal("", "S1SVM0002E", "uji.verb " + verb + "は処理できません。");
                }
            }
            catch (Refusal refusal)
            {
                reply.Element("kekkaCode").Value = refusal.MessageId;
                details = new XElement("shousaiJouhou", new XElement("message", refusal.Message));
            }
            reply.Add(details);
            byte[] body = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"UTF-8\"?>\r\n" + reply);
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = body.Length;
            context.Response.OutputStream.Write(body, 0, body.Length);
            context.Response.OutputStream.Close();
            return reply.Element("kekkaCode").Value;
        }

        // 手続情報取得: the procedure and the kind decide the login (1 ID, 2 inquiry number) and that a
        // signature is needed; kind 05 (and 01 with an arrival number, which the client makes 06) names a claim.
        private void Check(XElement reply, XElement details)
        {
            string kind = Optional("renkeiShubetsu");
            if (!Kinds.Contains(kind))
            {
                throw new Refusal("", "S1SVM0002E", "連携種別" + kind + "は処理できません。");
            }
            if (Optional("tetsuzukiShikibetsushi") != Procedure || Optional("tetsuzukiVersion") != ProcedureVersion)
            {
                throw new Refusal("", "S1SVM0007E", "手続識別子" + Optional("tetsuzukiShikibetsushi") + "、手続バージョン" + Optional("tetsuzukiVersion") + "の手続はありません。");
            }
            string number = Optional("toutatsuBangou");
            if (number.Length > 0 && !records.Read("claims").Any(c => c["toutatsuBangou"] == number))
            {
                throw new Refusal("", "S1SVM0004E", "到達番号" + number + "の請求情報がありません。");
            }
            session.Kind = kind == "01" && number.Length > 0 ? "06" : kind;
            session.Target = number;
            reply.Add(new XElement("shousaiCode", kind == "04" ? "21" : kind == "05" ? "111" : "11"));
            details.Add(new XElement("youshikiShikibetsushi", Procedure), new XElement("youshikiVersion", ProcedureVersion),
                new XElement("youshikiMeishou", ProcedureName));
        }

        // 認証: a user of users.tsv, or an inquiry number (the arrival number of a claim, acting for its office).
        // A user logged in by another session is a warning until the client asks for a forced login.
        private void Login()
        {
            string inquiry = Optional("toiawaseBangou");
            if (inquiry.Length > 0)
            {
                Dictionary<string, string> claim = records.Read("claims").FirstOrDefault(c => c["toutatsuBangou"] == inquiry)
                    ?? throw new Refusal("", "S1SVM0001E", "問合せ番号が正しくありません。");
                session.User = new Dictionary<string, string> { { "userId", "" }, { "offices", claim["jigyoushoBangou"] } };
                return;
            }
            string id = Optional("userId");
            Dictionary<string, string> user = records.User(id, Optional("password"))
                ?? throw new Refusal("", "S1SVM0001E", "ユーザIDまたはパスワードが正しくありません。");
            var others = sessions.Values.Where(s => s != session && s.User != null && s.User["userId"] == id && !s.Ended && s.Number == null
                && DateTime.Now - s.Seen < InUse).ToList();
            if (others.Count > 0 && Optional("kyouseiLoginFlag") != "1")
            {
                throw new Refusal("", "S1SVM0008W", "ユーザID「" + id + "」は他の画面でログイン中です。強制的にログインしますか？");
            }
            others.ForEach(s => s.Ended = true);
            session.User = user;
        }

        // 申請データ送信: the signed claim document, the attachments it signs and, for kind 02, the letter of proxy.
        private void Send(Dictionary<string, (string Name, byte[] Data)> files, XElement details)
        {
            RequireLogin();
            if (files == null || !files.ContainsKey("shinseishoXML"))
            {
                throw new Refusal("", "S1SVM0002E", "shinseishoXMLが設定されていません。");
            }
            if (session.Kind == "02" && !files.ContainsKey("ininjouTourokushou"))
            {
                throw new Refusal("", "S1SVM0002E", "委任状登録証が設定されていません。");
            }
            var document = new XmlDocument { PreserveWhitespace = true };
            document.Load(new MemoryStream(files["shinseishoXML"].Data));
            session.Signer = Verify((XmlDocument)document.Clone(), files);
            string office = Key(document, "事業所番号");
            if (office.Length > 0 && !Records.Offices(session.User).Contains(office))
            {
                throw new Refusal("", "S1SVM0003E", "事業所番号" + office + "の操作権限がありません。");
            }
            session.Document = document;
            session.Files = files;
            if (session.Kind == "05")
            {
                details.Add(new XElement("tsuushinran", ""), new XElement("mailTitle", "請求情報の訂正について"),
                    new XElement("mailHombun", "到達番号" + session.Target + "の請求情報を訂正しました。"));
            }
        }

        // 送信確認: records the sent claim with a new arrival number (state 5C01 到達) and answers the send page.
        private void Submit(XElement reply, XElement details)
        {
            RequireLogin();
            if (session.Files == null)
            {
                throw new Refusal("", "S1SVM0010E", "送信された申請データがありません。");
            }
            session.Number = records.NewToutatsuBangou();
            session.Nichiji = DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture);
            records.Add("claims", new Dictionary<string, string>
            {
                { "toutatsuBangou", session.Number }, { "jigyoushoBangou", Key(session.Document, "事業所番号") },
                { "todouhukenCode", Key(session.Document, "請求先連合会") }, { "seikyuuNengetsu", Key(session.Document, "請求年月") },
                { "kihonStatusCode", "5C01" }, { "kihonStatusMei", "到達" }, { "subStatusCode", "0" }, { "subStatusMei", "-" },
                { "errorMessageId", "" }, { "errorMessage", "" }, { "toutatsuNichiji", session.Nichiji }, { "tenkenKekka", "" },
            });
            string folder = Directory.CreateDirectory(records.PathOf("shinsei", session.Number)).FullName;
            foreach (var file in session.Files.Values)
            {
                File.WriteAllBytes(Path.Combine(folder, file.Name), file.Data);
            }
            File.WriteAllBytes(Path.Combine(folder, "shomei.cer"), session.Signer.RawData);
            if (session.Tsuushinran != null)
            {
                File.WriteAllText(Path.Combine(folder, "tsuushinran.txt"), session.Tsuushinran);
            }
            session.Files = null;
            Arrived(reply, details, session.Kind == "05" ? null : "送信結果");
        }

        // 到達確認: the arrival page of the submitted claim.
        private void Arrival(XElement reply, XElement details)
        {
            RequireLogin();
            if (session.Number == null)
            {
                throw new Refusal("", "S1SVM0010E", "送信された申請データがありません。");
            }
            Arrived(reply, details, "到達確認");
        }

        private void Arrived(XElement reply, XElement details, string title)
        {
            reply.Add(new XElement("errorCode", "1000"), new XElement("toutatsuBangou", session.Number));
            if (title == null) return;
            var rows = new[]
            {
                new[] { "到達番号", session.Number }, new[] { "到達日時", DateTime.ParseExact(session.Nichiji, "yyyyMMddHHmmss", CultureInfo.InvariantCulture).ToString("yyyy/MM/dd HH:mm:ss") },
                new[] { "事業所番号", Key(session.Document, "事業所番号") }, new[] { "請求年月", Key(session.Document, "請求年月") },
            };
            string page = "<!DOCTYPE html>\r\n<html><head><meta charset=\"utf-8\"><title>" + title + "</title></head><body><h1>" + title
                + "</h1><p>請求情報が到達しました。</p><table>\r\n"
                + string.Concat(rows.Select(r => "<tr><th>" + r[0] + "</th><td>" + SecurityElement.Escape(r[1]) + "</td></tr>\r\n")) + "</table>\r\n"
                + Hidden("toutatsuBangou", session.Number) + Hidden("toutatsuNichiji", session.Nichiji)
                + Hidden("messageID", "S1SVM0011I") + Hidden("messageNaiyou", "請求情報が到達しました。") + "</body></html>\r\n";
            details.Add(new XElement("gamenHtml", Convert.ToBase64String(Encoding.UTF8.GetBytes(page))));
        }

        private static string Hidden(string name, string value)
        {
            return "<input type=\"hidden\" name=\"" + name + "\" value=\"" + SecurityElement.Escape(value) + "\">\r\n";
        }

        /// <summary>
        /// Checks the XML signature of the claim document with the certificate in its KeyInfo: the signature
        /// value over SignedInfo and the digest of each reference, the document ("") and elements ("#Id")
        /// without the signature, the attachments (by file name) as sent. Mono's SignedXml cannot resolve a
        /// relative reference, so the digests are compared here.
        /// </summary>
        private static X509Certificate2 Verify(XmlDocument document, Dictionary<string, (string Name, byte[] Data)> files)
        {
            var element = (XmlElement)document.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0]
                ?? throw new Refusal("", "S1SVM0012E", "申請データに署名がありません。");
            var signed = new SignedXml(document);
            signed.LoadXml(element);
            X509Certificate2 certificate = signed.KeyInfo.OfType<KeyInfoX509Data>().Select(x => x.Certificates[0] as X509Certificate2).FirstOrDefault()
                ?? throw new Refusal("", "S1SVM0012E", "署名に証明書がありません。");
            element.ParentNode.RemoveChild(element);
            foreach (Reference reference in signed.SignedInfo.References)
            {
                byte[] data;
                if (reference.Uri.Length == 0 || reference.Uri.StartsWith("#"))
                {
                    XmlNode node = reference.Uri.Length == 0 ? document.DocumentElement : document.SelectSingleNode("//*[@Id='" + reference.Uri.Substring(1) + "']");
                    data = node == null ? new byte[0] : Canonical(node);
                }
                else if ((data = files.Values.FirstOrDefault(f => f.Name == reference.Uri).Data) == null)
                {
                    throw new Refusal("", "S1SVM0012E", "署名された添付ファイル" + reference.Uri + "が送信されていません。");
                }
                using (var digest = (HashAlgorithm)CryptoConfig.CreateFromName(reference.DigestMethod))
                {
                    if (!digest.ComputeHash(data).SequenceEqual(reference.DigestValue))
                    {
                        throw new Refusal("", "S1SVM0012E", "署名が正しくありません(" + reference.Id + ")。");
                    }
                }
            }
            var description = (SignatureDescription)CryptoConfig.CreateFromName(signed.SignatureMethod);
            using (HashAlgorithm hash = description.CreateDigest())
            {
                hash.ComputeHash(Canonical(signed.SignedInfo.GetXml()));
                if (!description.CreateDeformatter(certificate.PublicKey.Key).VerifySignature(hash, signed.SignatureValue))
                {
                    throw new Refusal("", "S1SVM0012E", "署名が正しくありません。");
                }
            }
            return certificate;
        }

        private static byte[] Canonical(XmlNode node)
        {
            var document = new XmlDocument { PreserveWhitespace = true };
            document.AppendChild(document.ImportNode(node, true));
            var transform = new XmlDsigC14NTransform();
            transform.LoadInput(document);
            return ((MemoryStream)transform.GetOutput(typeof(Stream))).ToArray();
        }

        private static string Key(XmlDocument document, string name)
        {
            return document.SelectSingleNode("/構成管理情報/申請書/申請書情報/キー情報/" + name)?.InnerText ?? "";
        }

        private void RequireLogin()
        {
            if (session.User == null)
            {
                throw new Refusal("", "S1SVM0009E", "ログインしていません。");
            }
        }

        private string Optional(string key)
        {
            return form.TryGetValue(key, out string value) ? value : "";
        }

        /// <summary>
        /// The fields of a multipart/form-data request; the file parts go to files under their part
        /// names, each with its file name (without the client's folder, as the signature's references name it).
        /// </summary>
        public static Dictionary<string, string> ReadMultipart(HttpListenerRequest request, Dictionary<string, (string Name, byte[] Data)> files)
        {
            var form = new Dictionary<string, string>();
            byte[] body;
            using (var buffer = new MemoryStream())
            {
                request.InputStream.CopyTo(buffer);
                body = buffer.ToArray();
            }
            byte[] boundary = Encoding.ASCII.GetBytes("\r\n--" + request.ContentType.Substring(request.ContentType.IndexOf("boundary=") + 9).Trim('"'));
            int part = IndexOf(body, boundary.Skip(2).ToArray(), 0) + boundary.Length - 2;
            while (part >= boundary.Length - 2 && part + 2 < body.Length && body[part] != '-')
            {
                int data = IndexOf(body, Encoding.ASCII.GetBytes("\r\n\r\n"), part) + 4;
                int end = IndexOf(body, boundary, data);
                string headers = Encoding.UTF8.GetString(body, part, data - part);
                string name = Regex.Match(headers, "name=\"([^\"]*)\"").Groups[1].Value;
                Match fileName = Regex.Match(headers, "filename=\"([^\"]*)\"");
                byte[] value = body.Skip(data).Take(end - data).ToArray();
                if (fileName.Success)
                {
                    files[name] = (fileName.Groups[1].Value.Replace('\\', '/').Split('/').Last(), value);
                }
                else
                {
                    form[name] = Encoding.UTF8.GetString(value);
                }
                part = end + boundary.Length;
            }
            return form;
        }

        private static int IndexOf(byte[] data, byte[] pattern, int start)
        {
            for (int i = start; i <= data.Length - pattern.Length; i++)
            {
                int j = 0;
                while (j < pattern.Length && data[i + j] == pattern[j]) j++;
                if (j == pattern.Length) return i;
            }
            return -1;
        }
    }
}
