// Stand-in for Outlook's object model: the members that the add-in calls, over mail held in memory.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace Microsoft.Office.Interop.Outlook
{
    public class Application
    {
        internal Inspector Active;

        /// <summary>Raised with each mail that arrives in the Inbox.</summary>
        public event Action<object> NewMail;

        public Inspector ActiveInspector() { return Active; }

        public void Deliver(MailItem mail) { if (NewMail != null) NewMail(mail); }
    }

    public class Explorer { }

    public class Inspector
    {
        public object CurrentItem { get; internal set; }
        public object WordEditor { get; internal set; }
        internal IList<Microsoft.Office.Tools.Ribbon.OfficeRibbon> Ribbons = new Microsoft.Office.Tools.Ribbon.OfficeRibbon[0];
    }

    public class MailItem
    {
        public string SenderName { get; set; }
        public string SenderEmailAddress { get; set; }
        public string To { get; set; }
        public string Subject { get; set; }
        public string Body { get; set; }
        public DateTime ReceivedTime { get; set; }
        public Attachments Attachments { get; private set; }

        public MailItem() { Attachments = new Attachments(); Body = ""; }

        public Recipients Recipients { get { return new Recipients(To); } }

        /// <summary>An inspector of this mail with an editor over its body, without a window.</summary>
        public Inspector GetInspector
        {
            get { return new Inspector { CurrentItem = this, WordEditor = new WordEditor(() => Body, () => "") }; }
        }

        /// <summary>
        /// Reads a mail file: header lines "From: Name &lt;address&gt;", "To: address", "Subject: text"
        /// and "Attach: path", a blank line, then the body. ReceivedTime is the file's time.
        /// </summary>
        public static MailItem Load(string path)
        {
            var mail = new MailItem { ReceivedTime = File.GetLastWriteTime(path) };
            string[] lines = File.ReadAllLines(path);
            int i = 0;
            for (; i < lines.Length && lines[i].Trim().Length > 0; i++)
            {
                int colon = lines[i].IndexOf(':');
                string key = lines[i].Substring(0, colon).Trim(), value = lines[i].Substring(colon + 1).Trim();
                Match from = Regex.Match(value, @"^(.*?)\s*<(.*)>$");
                if (key == "From")
                {
                    mail.SenderName = from.Success ? from.Groups[1].Value : value;
                    mail.SenderEmailAddress = from.Success ? from.Groups[2].Value : value;
                }
                else if (key == "To") mail.To = value;
                else if (key == "Subject") mail.Subject = value;
                else if (key == "Attach") mail.Attachments.Add(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(path)), value));
            }
            mail.Body = string.Join(Environment.NewLine, lines.Skip(i + 1));
            return mail;
        }
    }

    public class Recipient
    {
        public string Address { get; internal set; }
    }

    public class Recipients
    {
        readonly List<Recipient> list;

        internal Recipients(string to)
        {
            list = (to ?? "").Split(';', ',').Select(a => a.Trim()).Where(a => a.Length > 0).Select(a => new Recipient { Address = a }).ToList();
        }

        public Recipient Item(int index) { return list[index - 1]; }
    }

    public class Attachment
    {
        internal string Source;
        public string FileName { get { return Path.GetFileName(Source); } }
        public void SaveAsFile(string path) { File.Copy(Source, path, true); }
    }

    public class Attachments : IEnumerable
    {
        readonly List<Attachment> list = new List<Attachment>();

        public int Count { get { return list.Count; } }
        public Attachment Item(int index) { return list[index - 1]; }
        public void Add(string source) { list.Add(new Attachment { Source = source }); }
        public IEnumerator GetEnumerator() { return list.GetEnumerator(); }
    }

    /// <summary>
    /// Stand-in for the Word editor of a mail window: Range is the whole body, Application.Selection
    /// the selected text (Type 2 when text is selected, 1 when not).
    /// </summary>
    public class WordEditor
    {
        readonly Func<string> body, selection;

        public WordEditor(Func<string> body, Func<string> selection) { this.body = body; this.selection = selection; }
        public WordEditor Application { get { return this; } }
        public TextRange Range { get { return new TextRange(body()); } }
        public TextRange Selection { get { return new TextRange(selection()); } }
    }

    public class TextRange
    {
        public TextRange(string text) { Text = text ?? ""; }
        public string Text { get; private set; }
        public int Type { get { return Text.Length > 0 ? 2 : 1; } }
    }
}
