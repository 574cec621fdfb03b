/*
 * Runs an unattended rent-reminder batch. Main reads FenviRo.ini for the database and document
 * paths, connects, and loads templates, SMTP settings, sender, copy lists and day offsets from the
 * code-table entry *PAR/MMA; these steps must run in this order because later steps use the static
 * fields they fill. For reminder levels 1 and 2 it then queries contracts with overdue open items.
 * For each contract it fills an HTML template, raises each item's reminder level and emails the
 * tenants. Outside debug mode it also archives the mail as an .msg file with business-case,
 * distribution and store records. If anything was found, Logfill's daily log is mailed to the
 * protocol recipients.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Mail;
using System.Text;
using System.Xml;
using Microsoft.VisualBasic;

using CALTEZO;
using GCON;

namespace FenviRo {
    static class FenviRo {
        /// <summary>
        /// Expected as "server|database"; Main splits it into sqlDB, where index 0 becomes the
        /// global SQL server and index 1 is passed to Connect.
        /// </summary>
        private static string PelvetorDB;
        private static string[] sqlDB;
        /// <summary>
        /// Set when any command-line argument is given; it redirects every reminder to the first
        /// protocol recipient and skips all archiving.
        /// </summary>
        private static bool xDebugMode;
        /// <summary>
        /// One log file per day under the Log folder next to the executable; every Logfill call in
        /// Main writes here, and it is attached to the protocol mail.
        /// </summary>
        private static string xLogfile;
        /// <summary>
        /// Template file names for level 1 and level 2, read relative to gDokPath.
        /// </summary>
        private static string M1doc;
        private static string M2doc;
        private static string Absender;
        /// <summary>
        /// Copy lists for level 1 and level 2: the first non-empty entry goes to CC, all later ones
        /// to Bcc.
        /// </summary>
        private static string[] EmpfCC1;
        private static string[] EmpfCC2;
        /// <summary>
        /// Recipients of the final protocol mail; in debug mode its first entry also receives every
        /// reminder.
        /// </summary>
        private static string[] EmpfProt;
        /// <summary>
        /// Stored negated, so a parameter of 14 becomes -14 and the query selects items whose due
        /// date is before today minus 14 days.
        /// </summary>
        private static long Tage1;
        private static long Tage2;
        private static dbConnection dbconn = new dbConnection();
        /// <summary>
        /// Set as soon as either level finds a contract, even one later skipped for lack of an
        /// address; it alone decides whether the protocol mail goes out.
        /// </summary>
        private static bool MahnungenVorhanden = false;
        /// <summary>
        /// Shared by every Send in this run; host, port, SSL and credentials are set from the
        /// parameters before first use, and the timeout is in milliseconds.
        /// </summary>
        private static SmtpClient SmtpClient = new SmtpClient() { Timeout = 50000 };

        [STAThread]
        static void Main(string[] xArgs) {
            if (xArgs.Length > 0) xDebugMode = true;
            xLogfile = string.Format("{0}Log\\FenviRo_{1}.log", AppDomain.CurrentDomain.BaseDirectory, DateAndTime.Now.ToShortDateString());

            XmlDocument doc = new XmlDocument();
            try {
                // The ini is XML with root element Pelvetor; a missing file or element throws
                // here, is logged and ends the run before any database access.
                doc.Load(AppDomain.CurrentDomain.BaseDirectory + "FenviRo.ini");
                PelvetorDB = doc["Pelvetor"]["Pelvetor-DB"].InnerText;
                syKonstanten.gDokPath = doc["Pelvetor"]["DokPath"].InnerText;
                syKonstanten.gFilePath = doc["Pelvetor"]["FilePath"].InnerText;
            }
            catch (Exception x) {
                System.Diagnostics.Debug.WriteLine(x.ToString());
                Logfill("Fehler in Konfigurationsdatei FenviRo.ini", xLogfile);
                Logfill(x.ToString(), xLogfile);
                return;
            }

            sqlDB = PelvetorDB.Split('|');
            syKonstanten.gSQLserver = sqlDB[0];
            dbconn.Connect(sqlDB[1], "S");
            // Connect's success is only visible through the global connection state, so it is
            // checked here before anything reads from the database.
            if (syKonstanten.gCnn.State != System.Data.ConnectionState.Open) {
                Logfill("FEHLER: Datenbank konnte nicht geöffnet werden: " + sqlDB[0] + "|" + sqlDB[1], xLogfile);
                return;
            }

            // A default user name is set before the code table and parameter defaults are
            // initialised, since these read global state.
            if (string.IsNullOrEmpty(syKonstanten.gWinUser)) syKonstanten.gWinUser = "*Auto";
            A_BO.InitCodetabelle("");
            Parameter.Standardwerte_initialisieren();

            try {
                CODE_POS param = new CODE_POS();
                // A null result means the *PAR/MMA entry does not exist; malformed fields instead
                // throw below and are caught by the same handler.
                param = param.Read_CODE_POS("*PAR", "MMA");
                if (param == null) {
                    Logfill("FEHLER: Parameter in Codetabelle fehlen *PAR/MMA", xLogfile);
                    return;
                }
                // CTPtxt1 holds "level1template|level2template".
                M1doc = param.CTPtxt1.Split('|')[0];
                M2doc = param.CTPtxt1.Split('|')[1];
                Absender = param.CTPtxt3.Split('|')[0];
                EmpfCC1 = param.CTPtxt4.Split('|');
                EmpfCC2 = param.CTPtxt5.Split('|');
                EmpfProt = param.CTPtxt6.Split('|');
                // CTPtxt2 holds "host|port|flag"; SSL is on only when the flag is exactly "J".
                string[] smtp = param.CTPtxt2.Split('|');
                SmtpClient.Host = smtp[0];
                SmtpClient.Port = Convert.ToInt32(smtp[1]);
                SmtpClient.EnableSsl = smtp[2] == "J";
                // CTPtxt3 is split again: its first field serves both as sender address and as
                // SMTP user name, and its second is the credential's password.
                string[] konto = param.CTPtxt3.Split('|');
                SmtpClient.Credentials = new NetworkCredential(konto[0], konto[1]);
                Tage1 = Convert.ToInt64(param.CTPnum1 * -1);
                Tage2 = Convert.ToInt64(param.CTPnum2 * -1);
            }
            catch (Exception x) {
                Logfill("FEHLER: Parameter in Codetabelle sind falsch *PAR/MMA", xLogfile);
                Logfill(x.ToString(), xLogfile);
                return;
            }

            // mahnkz is the level items must already have: level 1 takes items at 0, level 2 items
            // at 1. Each processed item is then set to the current level, so an item moves 0, 1, 2
            // over successive runs.
            for (long mahnstufe = 1; mahnstufe <= 2; mahnstufe++) {
                long tage = mahnstufe == 1 ? Tage1 : Tage2;
                long mahnkz = mahnstufe - 1;

                MVERTRAG_VSListe liste = new MVERTRAG_VSListe();
                // Grouping by project, unit list and contract yields one row per contract, in
                // project and unit order; only rows with MVKtopstatus 0 are included.
                liste.Load_MVERTRAG_VS_Liste_Mahnung(string.Format("WHERE MVVbezahlt < MVVbruttoG and MVVausbuchkz = 0 and MVVmahnkz = {0} and MVKtopstatus = 0 ", mahnkz)
                    + string.Format("and DATEADD(DAY, MVKmietfaelligkeit, MVVmonat) < DATEADD(DAY,{0}, CAST(GETDATE() AS DATE)) GROUP BY MVKprojektnr, MVKtops, MVKvertragsnr ORDER BY MVKprojektnr, MVKtops ", tage));

                long anzahlVertraege = liste.Count_MVERTRAG_VS;
                // The list is read with 1-based indexes.
                for (long i = 1; i <= anzahlVertraege; i++) {
                    MahnungenVorhanden = true;
                    MVERTRAG_VS offen = liste.Get_MVERTRAG_VS(i);
                    Mietvertrag_aufbereitet vertrag = new Mietvertrag_aufbereitet(offen.MVVvertragsnr);
                    // Address of the first tenant, used only for the letter salutation.
                    Adresse_aufbereitet adresse = new Adresse_aufbereitet(vertrag.kaAdnr1, "P", false, true);
                    PROJEKT projekt = new PROJEKT();
                    projekt = projekt.Read_PROJEKT(vertrag.kaProjektnr);
                    // Amount of the grouped row; it appears in the log line and the total
                    // placeholder.
                    double betrag = Convert.ToDouble(offen.MVVbruttoG);
                    string projektOrt = Strings.Trim(Strings.Trim(projekt.PJplz) + " " + projekt.PJort);

                    Logfill(string.Format("{0}.Mahnung: {1} | {2} | {3} | EUR {4}", mahnstufe, projekt.PJname, vertrag.kaTopsListe, vertrag.kaMieterkurz, betrag.ToString("N2")), xLogfile);

                    // The template is read anew for every contract, so placeholders from the
                    // previous contract never carry over.
                    string text = File.ReadAllText(string.Format("{0}\\{1}", syKonstanten.gDokPath, mahnstufe == 1 ? M1doc : M2doc));
                    text = text.Replace("[Datum]", DateTime.Now.ToString("dd.MM.yyyy"));
                    text = text.Replace("[Projektstraße]", projekt.PJstrasse);
                    text = text.Replace("[ProjektOrt]", projektOrt);
                    text = text.Replace("[ListeTops]", vertrag.kaTopsListe);
                    text = text.Replace("[Briefanrede]", adresse.aaAnrede);
                    text = text.Replace("[Bankverbindung]", vertrag.raBank);
                    text = text.Replace("[Konto]", vertrag.raKontoIBAN);
                    text = text.Replace("[Kontowortlaut]", vertrag.raKontoWortlaut);
                    text = text.Replace("[VermieterName]", vertrag.kaVermieterName);
                    // Level 2 adds 50 to the total; for example, 1,200.00 open becomes 1,250.00.
                    // N2 formatting follows the current culture.
                    text = text.Replace("[GesamtBruttoOffen]", (mahnstufe == 1 ? betrag : betrag + 50d).ToString("N2"));

                    MVERTRAG_VSListe postenListe = new MVERTRAG_VSListe();
                    // Reloads the same contract's individual open items with the same filters, one
                    // table row each; here the unit status is compared as '0'.
                    postenListe.Load_MVERTRAG_VS_Liste("", string.Format("WHERE MVVbezahlt < MVVbruttoG And MVVausbuchkz = 0 And MVVmahnkz = {0} ", mahnkz)
                        + string.Format("And DATEADD(DAY, MVKmietfaelligkeit, MVVmonat) < DATEADD(DAY,{0}, CAST(GETDATE() AS DATE)) ", tage)
                        + string.Format("And MVVvertragsnr = {0} and MVKtopstatus = '0'", vertrag.kaVertragsnr));

                    StringBuilder zeilen = new StringBuilder();
                    long anzahlPosten = postenListe.Count_MVERTRAG_VS;
                    for (long j = 1; j <= anzahlPosten; j++) {
                        MVERTRAG_VS posten = postenListe.Get_MVERTRAG_VS(j);
                        zeilen.AppendLine("<tr>");
                        zeilen.AppendLine(string.Format("<td style='border:1px solid #000; padding: 0px 5px; line-height:14px; vertical-align:middle; text-align:left; font-family:Trebuchet MS; font-size:12pt;'>{0:MMMM yyyy}</td>", posten.MVVmonat));
                        zeilen.AppendLine(string.Format("<td style='border:1px solid #000; padding: 0px 5px; line-height:14px; vertical-align:middle; text-align:right; font-family:Trebuchet MS; font-size:12pt;'>{0}</td>", posten.MVVbruttoG.ToString("N2")));
                        zeilen.AppendLine(string.Format("<td style='border:1px solid #000; padding: 0px 5px; line-height:14px; vertical-align:middle; text-align:right; font-family:Trebuchet MS; font-size:12pt;'>{0}</td>", posten.MVVbezahlt.ToString("N2")));
                        // A payment date is shown only when it is after 1 Jan 2000; older or
                        // default dates give an empty cell.
                        if (posten._MVZdatum > new DateTime(2000, 1, 1)) {
                            zeilen.AppendLine(string.Format("<td style='border:1px solid #000; padding: 0px 5px; line-height:14px; vertical-align:middle; text-align:center; font-family:Trebuchet MS; font-size:12pt;'>{0:dd.MM.yyyy}</td>", posten._MVZdatum));
                        } else {
                            zeilen.AppendLine("<td style='border:1px solid #000; padding: 0px 5px; line-height:14px; vertical-align:middle; text-align:center; font-family:Trebuchet MS; font-size:12pt;'></td>");
                        }
                        // Remaining amount per item, for example 800.00 billed minus 300.00 paid
                        // gives 500.00.
                        decimal rest = posten.MVVbruttoG - posten.MVVbezahlt;
                        zeilen.AppendLine(string.Format("<td style='border:1px solid #000; padding: 0px 5px; line-height:14px; vertical-align:middle; text-align:right; font-family:Trebuchet MS; font-size:12pt;'>{0}</td>", rest.ToString("N2")));
                        zeilen.AppendLine("</tr>");
                        // Items are marked here, before the address check and before sending, so a
                        // contract skipped below still has its items raised to this level.
                        posten.MVVmahnkz = mahnstufe;
                        posten.Update_MVERTRAG_VS(posten);
                    }
                    // The template must contain this exact HTML comment, or the table rows are
                    // dropped.
                    text = text.Replace("<!-- hier werden Zeilen per Code eingefügt -->", zeilen.ToString());

                    MailMessage mail = new MailMessage();
                    mail.From = new MailAddress(Absender);
                    // Email1 is skipped when blank or whitespace, Email2 only when null or empty.
                    if (!xDebugMode) {
                        if (!string.IsNullOrWhiteSpace(vertrag.kaEmail1)) mail.To.Add(vertrag.kaEmail1);
                        if (!string.IsNullOrEmpty(vertrag.kaEmail2)) mail.To.Add(vertrag.kaEmail2);
                    } else {
                        mail.To.Add(EmpfProt.First());
                    }
                    // With no recipient the contract is logged and skipped, with no mail and no
                    // archive entry.
                    if (mail.To.Count == 0) {
                        Logfill(string.Format("FEHLER: keine E-Mail-Adresse beim Mietvertrag {0}, Mahnung nicht versendet", vertrag.kaVertragsnr), xLogfile);
                        continue;
                    }
                    long anzahlKopien = 0;
                    // The counter ignores empty entries, so a list like "|a|b" still puts a in CC
                    // and b in Bcc.
                    foreach (string empfaenger in mahnstufe == 1 ? EmpfCC1 : EmpfCC2) {
                        if (string.IsNullOrEmpty(empfaenger)) continue;
                        anzahlKopien++;
                        if (anzahlKopien == 1) mail.CC.Add(empfaenger);
                        else mail.Bcc.Add(empfaenger);
                    }
                    mail.Subject = string.Format("{0}. Zahlungserinnerung - Mietvertrag {1}, {2} - {3}", mahnstufe, projekt.PJstrasse, projektOrt, vertrag.kaTopsListe);
                    mail.IsBodyHtml = true;
                    mail.Body = text;
                    SmtpClient.Send(mail);

                    // Archiving runs only after a successful Send and never in debug mode.
                    if (!xDebugMode) {
                        GFALL gfall = new GFALL();
                        // MsgKit rebuilds the sent mail as an Outlook .msg; only To and CC
                        // recipients are copied, not Bcc.
                        MsgKit.Sender sender = new MsgKit.Sender(mail.From.Address, mail.From.DisplayName, MsgKit.Enums.AddressType.Smtp, MsgKit.Enums.MessageFormat.TextAndHtml, false, true);
                        MsgKit.Email msg = new MsgKit.Email(sender, mail.Subject, false, false);
                        msg.SentOn = DateTime.Now;
                        msg.BodyHtml = mail.Body;
                        foreach (MailAddress adr in mail.To) {
                            msg.Recipients.AddTo(adr.Address, "", MsgKit.Enums.AddressType.Smtp, MsgKit.Enums.MapiObjectType.MAPI_MAILUSER, MsgKit.Enums.RecipientRowDisplayType.MessagingUser);
                        }
                        foreach (MailAddress adr in mail.CC) {
                            msg.Recipients.AddCc(adr.Address, "", MsgKit.Enums.AddressType.Smtp, MsgKit.Enums.MapiObjectType.MAPI_MAILUSER, MsgKit.Enums.RecipientRowDisplayType.MessagingUser);
                        }
                        // The same temp file is overwritten for every contract with
                        // FileMode.Create; it is copied into the file store below.
                        string msgDatei = syKonstanten.gTempPath + "\\Mietmahnung.msg";
                        using (FileStream fs = new FileStream(msgDatei, FileMode.Create)) {
                            msg.Save(fs);
                        }

                        // Both IDs come from the record-ID generator; storeId links the business
                        // case to the SYSTORE row inserted at the end.
                        gfall.GFgfnummer = A_BO.GetNewRecordID("GF");
                        long storeId = A_BO.GetNewRecordID("ST");
                        gfall.GFprojektnr = vertrag.kaProjektnr;
                        gfall.GFmvertragsnr = vertrag.kaVertragsnr;
                        gfall.GFmangelId = 0L;
                        gfall.GFgfvorlagenr = -3L;
                        gfall.GFvbez = "eMail Out";
                        gfall.GFsortierung = "0";
                        gfall.GFkategorie = "0";
                        gfall.GFklasse = "0";
                        gfall.GFbezeichnung = mail.Subject;
                        // The subject is cut to 100 characters; the cut text is also the store
                        // title and part of the stored file name.
                        if (Strings.Len(gfall.GFbezeichnung) > 100) gfall.GFbezeichnung = gfall.GFbezeichnung.Substring(0, 100);
                        gfall.GFdatum = DateTime.Today;
                        gfall.GFfiletype = "msg";
                        gfall.GFAart = "D";
                        gfall.GFAvorlage = msgDatei;
                        gfall.GFAjournal = -1;
                        gfall.GFAstoreid = storeId;
                        gfall.Insert_GFALL(gfall);

                        // One distribution entry is written for each tenant address number greater
                        // than 0, from that address record.
                        if (vertrag.kaAdnr1 > 0L) {
                            GFALL_VTL verteiler = new GFALL_VTL();
                            verteiler.GFVgfnummer = gfall.GFgfnummer;
                            ADRESSE mieter = ADRESSE.Read_ADRESSE(vertrag.kaAdnr1, false);
                            verteiler.GFVzuskennz = mieter.ADzuskennz;
                            verteiler.GFVadnr = mieter.ADadnr;
                            verteiler.GFVsort = mieter.ADsube;
                            verteiler.Insert_GFALL_VTL(verteiler);
                        }
                        if (vertrag.kaAdnr2 > 0L) {
                            GFALL_VTL verteiler = new GFALL_VTL();
                            verteiler.GFVgfnummer = gfall.GFgfnummer;
                            ADRESSE mieter = ADRESSE.Read_ADRESSE(vertrag.kaAdnr2, false);
                            verteiler.GFVzuskennz = mieter.ADzuskennz;
                            verteiler.GFVadnr = mieter.ADadnr;
                            verteiler.GFVsort = mieter.ADsube;
                            verteiler.Insert_GFALL_VTL(verteiler);
                        }

                        SYSTORE store = new SYSTORE();
                        // gFilePath and the generated name are joined without a separator, so the
                        // configured path must end with one.
                        string dateiname = syFunktionen.CreateFileName(0L, gfall.GFgfnummer, storeId, "GF", gfall.GFbezeichnung) + ".msg";
                        FileSystem.FileCopy(msgDatei, syKonstanten.gFilePath + dateiname);
                        store.STstoreid = storeId;
                        store.SThnr = 1L;
                        store.STtitel = gfall.GFbezeichnung;
                        store.STdatum = DateTime.Now;
                        store.STfileorig = msgDatei;
                        store.STfilename = dateiname;
                        // The size is taken from the temp copy, which is identical to the stored
                        // file.
                        store.STfilesize = new FileInfo(msgDatei).Length;
                        store.STfiletype = "msg";
                        store.Insert_SYSTORE(store);
                    }
                }
            }

            // All protocol recipients are added unfiltered, and today's log file is attached as
            // the protocol.
            if (MahnungenVorhanden) {
                StringBuilder body = new StringBuilder();
                body.AppendLine("<html><body>");
                body.AppendLine("<p style=\"font-family: 'Trebuchet MS'; font-size: 12pt; margin: 0;\">Beim heute durchgeführten Mahnlauf wurden Mahnungen lt. angehängtem Protokoll versendet.</p>");
                body.AppendLine("</body></html>");
                MailMessage protokoll = new MailMessage();
                protokoll.From = new MailAddress(Absender);
                foreach (string empfaenger in EmpfProt) {
                    protokoll.To.Add(empfaenger);
                }
                protokoll.Attachments.Add(new System.Net.Mail.Attachment(xLogfile));
                protokoll.Subject = "Protokoll Mahnungsversand Miete";
                protokoll.IsBodyHtml = true;
                protokoll.Body = body.ToString();
                SmtpClient.Send(protokoll);
            }
        }


        /// <summary>
        /// Before each write, a log file larger than 10,000,000 bytes is deleted, so logging starts
        /// over in a new file. The message is then written as one line: date, tab, time, tab, text;
        /// an empty message writes a single space. Failures in either step go to the Windows event
        /// log under the source "Kontoauszug" and are not rethrown.
        /// </summary>
        private static void Logfill(string lMsgText, string logfile) {
            try {
                if (File.Exists(logfile)) {
                    FileInfo fileInfo = new FileInfo(logfile);
                    if (fileInfo.Length > 10000000) fileInfo.Delete();
                }
            }
            catch (Exception ex) {
                System.Diagnostics.EventLog.WriteEntry("Kontoauszug", ex.ToString());
            }
            try {
                // A missing file is created with a new StreamWriter; an existing one is opened for
                // appending.
                if (!File.Exists(logfile)) {
                    StreamWriter sw = new StreamWriter(logfile);
                    if (lMsgText.Length > 0) sw.WriteLine(DateAndTime.Now.ToShortDateString() + "\t" + DateAndTime.Now.ToLongTimeString() + "\t" + lMsgText);
                    else { sw.WriteLine(" "); }
                    sw.Close();
                }
                else {
                    StreamWriter sw = File.AppendText(logfile);
                    if (lMsgText.Length > 0) sw.WriteLine(DateAndTime.Now.ToShortDateString() + "\t" + DateAndTime.Now.ToLongTimeString() + "\t" + lMsgText);
                    else { sw.WriteLine(" "); }
                    sw.Close();
                }
            }
            catch (Exception ex) {
                System.Diagnostics.EventLog.WriteEntry("Kontoauszug", ex.ToString());
            }
        }
    }
}
