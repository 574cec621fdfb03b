/*
 * The code sets up a fresh test database with a setup script and starts an SMTP sink, then opens
 * the shared connection `syKonstanten.gCnn` and seeds the reminder parameters, a landlord and a
 * project. Each test adds tenants and contracts whose debits are dated relative to today. It then
 * runs FenviRo.exe under mono in its own temporary folder and checks the reminder flags in
 * MVERTRAG_VS, the mails that newly appeared in the sink's maildir, the dated log file and the
 * GFALL/SYSTORE archive rows. xUnit's `IClassFixture` shares one `Mahnlauf` instance, and so one
 * database and connection, across all three tests, which is why each test uses its own unit
 * numbers and new addresses.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Diagnostics;
using System.IO;
using System.Linq;
using CALTEZO;
using GCON;
using MsgReader.Mime;
using Xunit;

namespace FenviRo.Tests {
    /// <summary>
    /// A fresh test database made by the setup script, connected in this process the way FenviRo
    /// connects, with the reminder parameters *PAR/MMA pointing at the SMTP sink, and one project.
    /// </summary>
    public class Mahnlauf : IDisposable {
        /// <summary>
        /// Used three times: passed to the setup script, to `Connect`, and written into the ini of
        /// every program run.
        /// </summary>
        public const string Datenbank = "fenviro_test";
        /// <summary>
        /// The sink's delivered mails are read from the maildir `new` subfolder, whose base comes
        /// from `SMTP_SINK_DIR` or falls back to /tmp/smtp-sink.
        /// </summary>
        public static readonly string Postfach = Path.Combine(Environment.GetEnvironmentVariable("SMTP_SINK_DIR") ?? "/tmp/smtp-sink", "maildir", "new");
        public readonly PROJEKT Projekt;
        public readonly ADRESSE Vermieter;

        public Mahnlauf() {
            // A message box of CALTEZO fails at once instead of waiting for a click.
            Environment.SetEnvironmentVariable("DISPLAY", null);
            string repo = Repo();
            // Bash gets the script path and its trailing argument as one argument string, so it
            // runs setup.sh with the database name and sink.sh with `start`.
            foreach (string skript in new[] { Path.Combine(repo, "005_CALTEZO", "db", "setup.sh") + " " + Datenbank, Path.Combine(repo, "stubs", "smtp", "sink.sh") + " start" }) {
                using (Process lauf = Process.Start(new ProcessStartInfo("bash", skript) { UseShellExecute = false })) {
                    lauf.WaitForExit();
                    // A failing script stops the fixture, so no test runs against a half-built
                    // database or without a sink.
                    if (lauf.ExitCode != 0) throw new InvalidOperationException(skript + " endete mit " + lauf.ExitCode);
                }
            }
            syKonstanten.gSQLserver = "localhost";
            // The explicit state check below guards every later `Ausfuehren` and `Wert` call,
            // because they all use the global `gCnn`.
            new dbConnection().Connect(Datenbank, "S");
            if (syKonstanten.gCnn.State != ConnectionState.Open) throw new InvalidOperationException("Datenbank " + Datenbank + " ist nicht offen");
            syKonstanten.gWinUser = "*TEST";
            A_BO.InitCodetabelle("");
            Parameter.Standardwerte_initialisieren();

            // The `*PAR/MMA` row as the tests read it back: the first reminder copies `kopie1` and
            // blind-copies `bcc1`, the second reminder copies `kopie2`, and the protocol goes to
            // `protokoll` and `chef`. `CTPnum1` 14 and `CTPnum2` 28 put a 20-day-old debit at the
            // first reminder and a 60-day-old one at the second.
            Ausfuehren("INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPcodeart, CTPsort, CTPtxt1, CTPtxt2, CTPtxt3, CTPtxt4, CTPtxt5, CTPtxt6, CTPnum1, CTPnum2, CTPloek) " +
                       "VALUES ('*PAR', 'MMA', 'S', 1, 'Mahnung1.html|Mahnung2.html', ?, 'hausverwaltung@localhost|geheim', 'kopie1@localhost||bcc1@localhost', 'kopie2@localhost', 'protokoll@localhost|chef@localhost', 14, 28, '')",
                       "127.0.0.1|" + (Environment.GetEnvironmentVariable("SMTP_SINK_PORT") ?? "2525") + "|N");
            // These code rows back the references used below: unit type `W` in TOPS, country `A`
            // in project and addresses, and title `0` in `Adresse`.
            Ausfuehren("INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPcodeart, CTPsort, CTPtxt1, CTPtxt3, CTPloek) VALUES ('EINHEITENART', 'W', 'A', 1, 'Wohnung', '1', '')");
            Ausfuehren("INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPcodeart, CTPsort, CTPtxt1, CTPloek) VALUES ('LAND', 'A', 'A', 1, 'Österreich', '')");
            Ausfuehren("INSERT INTO CODE_POS (CTPcodename, CTPindex, CTPcodeart, CTPsort, CTPtxt1, CTPloek) VALUES ('TITEL', '0', 'A', 1, '-', '')");
            // The landlord is entered as `MVKadnr3` on every contract that `Vertrag` creates.
            Vermieter = Adresse("Seeblick Errichtungs GmbH", "");
            // The street, postcode and town reappear in the asserted mail subject, the IBAN in the
            // letter text and `PJname` in the log lines.
            Projekt = new PROJEKT { PJprojektnr = A_BO.PJ_GetProjektnr(), PJname = "Seeblick", PJkurzzeichen = "SEE", PJbereich = "001", PJland = "A", PJwcd = "EUR",
                PJstrasse = "Seestraße 5", PJplz = "6900", PJort = "Bregenz", PJbankMV = "Landesbank", PJbankbicMV = "LBANATWW", PJbankibanMV = "AT11 2222 3333 4444 5555", PJbankWortlautMV = "Seeblick Mieten" };
            Assert.True(Projekt.Insert_PROJEKT(Projekt));
        }

        /// <summary>The repository root, two folders above this source file.</summary>
        private static string Repo([System.Runtime.CompilerServices.CallerFilePath] string quelle = "") =>
            Path.GetFullPath(Path.Combine(Path.GetDirectoryName(quelle), "..", ".."));

        public static ADRESSE Adresse(string name, string email) {
            // `ADbriefa` is the salutation the first test finds in the letter. An empty `email`
            // gives a tenant the run cannot mail, as in the third test.
            ADRESSE ad = new ADRESSE { ADadnr = A_BO.GetNewRecordID("AD"), ADanrede = "1", ADtitel = "0", ADznf1 = name, ADsube = name, ADbriefa = "Sehr geehrte(r) " + name, ADemail = email, ADland = "A", ADloek = "" };
            Assert.True(ad.Insert_ADRESSE(ad));
            return ad;
        }

        /// <summary>A rental contract of one unit with one monthly debit per (days before today, gross, paid, reminder flag).</summary>
        public long Vertrag(ADRESSE mieter, string top, params (int tage, decimal brutto, decimal bezahlt, long mahnkz)[] posten) {
            // The contract links the given tenant as `MVKadnr` and the fixture's landlord as
            // `MVKadnr3` to the fixture's project, with a fixed start date.
            MVERTRAG mv = new MVERTRAG { MVKvertragsnr = A_BO.GetNewRecordID("MV"), MVKprojektnr = Projekt.PJprojektnr, MVKadnr = mieter.ADadnr, MVKadnr3 = Vermieter.ADadnr,
                MVKmietfaelligkeit = 1, MVKtopstatus = "0", MVKbeginn = new DateTime(2026, 1, 1) };
            Assert.True(mv.Insert_MVERTRAG(mv));
            // The unit is stored in TOPS before the contract-unit link; `top` must differ between
            // contracts because the project is shared.
            Ausfuehren("INSERT INTO TOPS (TOPprojektnr, TOPeinheitennr, TOPbaulos, TOPeinheitenart) VALUES (?, ?, '1', 'W')", Projekt.PJprojektnr, top);
            MVERTRAG_TOP mvt = new MVERTRAG_TOP { MVTvertragsnr = mv.MVKvertragsnr, MVTprojektnr = Projekt.PJprojektnr, MVTeinheitennr = top, MVTbezeichnung = "Top " + top, MVTdatum = new DateTime(2026, 1, 1) };
            Assert.True(mvt.Insert_MVERTRAG_TOP(mvt));
            foreach (var p in posten) {
                // The due month is today minus `tage`, so the age holds on any run date. For
                // example, (20, 800, 0, 0) is 20 days old and unpaid with no flag, which lies past
                // day 14 but before day 28 and so calls for a first reminder.
                MVERTRAG_VS vs = new MVERTRAG_VS { MVVvertragsnr = mv.MVKvertragsnr, MVVmonat = DateTime.Today.AddDays(-p.tage), MVVbruttoG = p.brutto, MVVbrutto1 = p.brutto, MVVbezahlt = p.bezahlt, MVVmahnkz = p.mahnkz };
                // This insert reports success as the string "True" rather than a bool.
                Assert.Equal("True", vs.Insert_MVERTRAG_VS(vs));
            }
            return mv.MVKvertragsnr;
        }

        public static void Ausfuehren(string sql, params object[] werte) {
            using (OleDbCommand cmd = new OleDbCommand(sql, syKonstanten.gCnn)) {
                foreach (object w in werte) cmd.Parameters.AddWithValue("@p", w);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// `ExecuteScalar` gives the first column of the first row and null when no row matches;
        /// the `Assert.Null` checks on GFALL depend on this.
        /// </summary>
        public static object Wert(string sql, params object[] werte) {
            using (OleDbCommand cmd = new OleDbCommand(sql, syKonstanten.gCnn)) {
                foreach (object w in werte) cmd.Parameters.AddWithValue("@p", w);
                return cmd.ExecuteScalar();
            }
        }

        /// <summary>
        /// Runs "mono FenviRo.exe args" in a new folder holding the program, its ini, the letter
        /// templates, Log and Ablage; returns the mails the sink received meanwhile.
        /// </summary>
        public static List<Message> Starten(out string ordner, params string[] args) {
            // Eight hex digits of a GUID give each run its own folder, so logs, archive files and
            // templates of separate runs never mix. The folder is handed back for the log and
            // Ablage checks.
            ordner = Path.Combine(Path.GetTempPath(), "fenviro-" + Guid.NewGuid().ToString("N").Substring(0, 8));
            string bin = AppDomain.CurrentDomain.BaseDirectory;
            foreach (string sub in new[] { "Vorlagen", "Log", "Ablage" }) Directory.CreateDirectory(Path.Combine(ordner, sub));
            // FenviRo.exe and its libraries must therefore be in the test output folder alongside
            // the tests.
            foreach (string datei in Directory.GetFiles(bin).Where(d => new[] { ".exe", ".dll", ".config" }.Contains(Path.GetExtension(d).ToLower())))
                File.Copy(datei, Path.Combine(ordner, Path.GetFileName(datei)));
            foreach (string datei in Directory.GetFiles(Path.Combine(bin, "Vorlagen")))
                File.Copy(datei, Path.Combine(ordner, "Vorlagen", Path.GetFileName(datei)));
            // The ini names the same database as the fixture, with template and archive folders
            // given relative to the run folder.
            File.WriteAllText(Path.Combine(ordner, "FenviRo.ini"), "<Pelvetor><Pelvetor-DB>localhost|" + Datenbank + "</Pelvetor-DB><DokPath>Vorlagen</DokPath><FilePath>Ablage</FilePath></Pelvetor>");

            // Mails are told apart by diffing the maildir, so any file the sink receives during
            // the run counts as a result.
            HashSet<string> vorher = new HashSet<string>(Directory.GetFiles(Postfach));
            ProcessStartInfo start = new ProcessStartInfo("mono", "FenviRo.exe " + string.Join(" ", args)) { WorkingDirectory = ordner, UseShellExecute = false };
            // `MONO_IOMAP=all` lets mono resolve paths regardless of case and backslashes.
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            // The Austrian German locale goes with the decimal commas the tests expect, such as
            // "EUR 800,00".
            start.EnvironmentVariables["LANG"] = "de_AT.UTF-8";
            // Event log writes go to a local store inside the run folder.
            start.EnvironmentVariables["MONO_EVENTLOG_TYPE"] = "local:" + Path.Combine(ordner, "eventlog");
            using (Process lauf = Process.Start(start)) {
                // After 180000 ms, three minutes, the hung process is killed and the test fails
                // with a timeout.
                if (!lauf.WaitForExit(180000)) { lauf.Kill(); throw new TimeoutException("FenviRo.exe endet nicht"); }
            }
            // Each new file is parsed as a MIME message for the header and body checks.
            return Directory.GetFiles(Postfach).Where(f => !vorher.Contains(f)).Select(f => Message.Load(new FileInfo(f))).ToList();
        }

        /// <summary>
        /// The connection closes once, after every test sharing the fixture has run.
        /// </summary>
        public void Dispose() => new dbConnection().DisConnect();
    }

    /// <summary>
    /// The reminder run: unpaid monthly debits past the first and second reminder days are
    /// flagged, mailed to the tenants with the copy lists, archived as .msg business cases, and
    /// the day's log is mailed as protocol.
    /// </summary>
    public class MahnlaufTests : IClassFixture<Mahnlauf> {
        private readonly Mahnlauf d;
        public MahnlaufTests(Mahnlauf daten) { d = daten; }

        /// <summary>
        /// The debit is found again by contract and the same today-minus-days date that `Vertrag`
        /// stored.
        /// </summary>
        private static long Mahnkz(long vertrag, int tage) =>
            Convert.ToInt64(Mahnlauf.Wert("SELECT MVVmahnkz FROM MVERTRAG_VS WHERE MVVvertragsnr = ? AND MVVmonat = ?", vertrag, DateTime.Today.AddDays(-tage)));

        private static string Text(Message m) => m.HtmlBody.GetBodyAsText();
        /// <summary>
        /// The sink records envelope recipients in `X-RcptTo`, which is the only place a Bcc
        /// address shows up.
        /// </summary>
        private static string Empfaenger(Message m) => m.Headers.UnknownHeaders["X-RcptTo"];

        [Fact]
        public void Erste_und_zweite_Mahnung_mit_Archiv_und_Protokoll() {
            ADRESSE berger = Mahnlauf.Adresse("Berger", "berger@localhost");
            ADRESSE moser = Mahnlauf.Adresse("Moser", "moser@localhost");
            ADRESSE wolf = Mahnlauf.Adresse("Wolf", "wolf@localhost");
            // Berger's debit is 20 days old and unpaid, so it gets the first reminder; Moser's is
            // 60 days old, part-paid and flagged 1, so it gets the second; Wolf's is fully paid
            // and is left alone.
            long v1 = d.Vertrag(berger, "1", (20, 800m, 0m, 0));
            long v2 = d.Vertrag(moser, "2", (60, 800m, 300m, 1));
            long v3 = d.Vertrag(wolf, "3", (40, 800m, 800m, 0));

            List<Message> mails = Mahnlauf.Starten(out string ordner);

            Assert.Equal(1, Mahnkz(v1, 20));
            Assert.Equal(2, Mahnkz(v2, 60));
            Assert.Equal(0, Mahnkz(v3, 40));
            // Three mails: two reminders and one protocol.
            Assert.Equal(3, mails.Count);
            Message m1 = mails.Single(m => m.Headers.Subject.StartsWith("1. "));
            Assert.Equal("1. Zahlungserinnerung - Mietvertrag Seestraße 5, 6900 Bregenz - 1", m1.Headers.Subject);
            Assert.Equal("berger@localhost", m1.Headers.To.Single().Address);
            Assert.Equal("kopie1@localhost", m1.Headers.Cc.Single().Address);
            Assert.Contains("bcc1@localhost", Empfaenger(m1));
            Assert.Contains("Sehr geehrte(r) Berger", Text(m1));
            Assert.Contains("EUR 800,00", Text(m1));
            Assert.Contains("AT11 2222 3333 4444 5555", Text(m1));
            Message m2 = mails.Single(m => m.Headers.Subject.StartsWith("2. "));
            Assert.Equal("moser@localhost", m2.Headers.To.Single().Address);
            Assert.Equal("kopie2@localhost", m2.Headers.Cc.Single().Address);
            Assert.Contains("gesamt EUR 550,00", Text(m2));
            Message prot = mails.Single(m => m.Headers.Subject == "Protokoll Mahnungsversand Miete");
            Assert.Equal(new[] { "protokoll@localhost", "chef@localhost" }, prot.Headers.To.Select(a => a.Address).ToArray());
            // The log file name carries today's date as dd.MM.yyyy.
            string log = File.ReadAllText(Path.Combine(ordner, "Log", "FenviRo_" + DateTime.Today.ToString("dd.MM.yyyy") + ".log"));
            Assert.Contains("1.Mahnung: Seeblick | 1 |", log);
            Assert.Contains("2.Mahnung: Seeblick | 2 |", log);
            // The protocol's only attachment is that day's log file.
            Assert.Equal(Path.GetFileName(Path.Combine(ordner, "Log", "FenviRo_" + DateTime.Today.ToString("dd.MM.yyyy") + ".log")), prot.Attachments.Single().FileName);
            Assert.Contains("2.Mahnung: Seeblick", prot.Attachments.Single().GetBodyAsText());

            // For each reminded contract, the test checks the archived mail: its business case,
            // the tenant on its distribution row and the stored .msg file.
            foreach (var (vertrag, mail, mieter) in new[] { (v1, m1, berger), (v2, m2, moser) }) {
                long gf = Convert.ToInt64(Mahnlauf.Wert("SELECT GFgfnummer FROM GFALL WHERE GFmvertragsnr = ? AND GFvbez = 'eMail Out'", vertrag));
                Assert.Equal(mieter.ADadnr, Convert.ToInt64(Mahnlauf.Wert("SELECT GFVadnr FROM GFALL_VTL WHERE GFVgfnummer = ?", gf)));
                string datei = Convert.ToString(Mahnlauf.Wert("SELECT STfilename FROM SYSTORE WHERE STtitel = ?", mail.Headers.Subject));
                // The stored file name is appended directly to the Ablage path, with its
                // backslashes turned into slashes for the Unix file system.
                using (var msg = new MsgReader.Outlook.Storage.Message(Path.Combine(ordner, "Ablage") + datei.Replace('\\', '/'), FileAccess.Read)) {
                    Assert.Equal(mail.Headers.Subject, msg.Subject);
                    Assert.Contains(mieter.ADemail, msg.Recipients.Select(r => r.Email));
                }
            }
            // A paid contract leaves no business case at all.
            Assert.Null(Mahnlauf.Wert("SELECT GFgfnummer FROM GFALL WHERE GFmvertragsnr = ?", v3));
        }

        [Fact]
        public void Testlauf_schickt_an_Protokollempfaenger_ohne_Archiv() {
            ADRESSE huber = Mahnlauf.Adresse("Huber", "huber@localhost");
            long v = d.Vertrag(huber, "4", (20, 700m, 0m, 0));

            // With the `test` argument the reminder is mailed to the first protocol address
            // instead of the tenant.
            List<Message> mails = Mahnlauf.Starten(out string ordner, "test");

            Message m = mails.Single(x => x.Headers.Subject.StartsWith("1. "));
            Assert.Equal("protokoll@localhost", m.Headers.To.Single().Address);
            Assert.DoesNotContain("huber@localhost", Empfaenger(m));
            // In test mode the flag is still raised, yet no business case is archived.
            Assert.Equal(1, Mahnkz(v, 20));
            Assert.Null(Mahnlauf.Wert("SELECT GFgfnummer FROM GFALL WHERE GFmvertragsnr = ?", v));
            Assert.Single(mails, x => x.Headers.Subject == "Protokoll Mahnungsversand Miete");
        }

        [Fact]
        public void Mieter_ohne_Email_haelt_den_Lauf_nicht_auf() {
            // One tenant without an address and one with; both debits are due for a first
            // reminder.
            ADRESSE ohne = Mahnlauf.Adresse("Ohne", "");
            ADRESSE lang = Mahnlauf.Adresse("Lang", "lang@localhost");
            long v1 = d.Vertrag(ohne, "5", (20, 500m, 0m, 0));
            long v2 = d.Vertrag(lang, "6", (20, 600m, 0m, 0));

            List<Message> mails = Mahnlauf.Starten(out string ordner);

            // Only the tenant with an address gets a reminder, while the protocol is still sent.
            Assert.Equal("lang@localhost", mails.Single(m => m.Headers.Subject.StartsWith("1. ")).Headers.To.Single().Address);
            Assert.Single(mails, m => m.Headers.Subject == "Protokoll Mahnungsversand Miete");
            Assert.Equal(1, Mahnkz(v2, 20));
            // The skipped contract is named in the day's log by its number.
            Assert.Contains("keine E-Mail-Adresse beim Mietvertrag " + v1, File.ReadAllText(Path.Combine(ordner, "Log", "FenviRo_" + DateTime.Today.ToString("dd.MM.yyyy") + ".log")));
        }
    }
}
