// The Outlook stand-in's host: loads the add-in named on the command line, lists the mail files of
// a folder as an Inbox, and opens read and compose windows with the add-in's ribbons.
// Usage: mono Outlook.exe <add-in assembly> [mail folder]
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Office.Interop.Outlook;
using Microsoft.Office.Tools.Outlook;
using Microsoft.Office.Tools.Ribbon;

namespace OutlookStandIn
{
    public class Host
    {
        public readonly Microsoft.Office.Interop.Outlook.Application Application = new Microsoft.Office.Interop.Outlook.Application();
        public readonly OutlookAddIn AddIn;
        readonly Type[] ribbonTypes;

        /// <summary>Creates the add-in's class and starts it.</summary>
        public Host(Assembly addIn)
        {
            Type[] types = addIn.GetTypes();
            ribbonTypes = types.Where(t => t.IsSubclassOf(typeof(OfficeRibbon))).ToArray();
            AddIn = (OutlookAddIn)Activator.CreateInstance(types.First(t => t.IsSubclassOf(typeof(OutlookAddIn))));
            AddIn.Start(Application);
        }

        /// <summary>A read or compose window of the mail, with the add-in's ribbons of that type.</summary>
        public MailWindow Open(MailItem mail, bool compose)
        {
            string type = compose ? "Microsoft.Outlook.Mail.Compose" : "Microsoft.Outlook.Mail.Read";
            var ribbons = ribbonTypes.Select(t => (OfficeRibbon)Activator.CreateInstance(t)).Where(r => r.RibbonType == type);
            return new MailWindow(Application, mail, compose, ribbons.ToArray());
        }

        [STAThread]
        static void Main(string[] args)
        {
            System.Windows.Forms.Application.EnableVisualStyles();
            var host = new Host(Assembly.LoadFrom(args[0]));
            System.Windows.Forms.Application.Run(new InboxWindow(host, args.Length > 1 ? args[1] : "."));
        }
    }

    public class InboxWindow : Form
    {
        public InboxWindow(Host host, string folder)
        {
            Text = "Inbox - " + Path.GetFullPath(folder);
            Size = new Size(600, 400);
            var mails = new ListBox { Dock = DockStyle.Fill };
            mails.Items.AddRange(Directory.GetFiles(folder, "*.eml").OrderBy(f => f).ToArray());
            var buttons = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
            Func<MailItem> selected = () => MailItem.Load((string)mails.SelectedItem);
            Action open = () => { if (mails.SelectedItem != null) host.Open(selected(), false).Show(); };
            buttons.Controls.Add(Button("Open", open));
            buttons.Controls.Add(Button("New Mail", () => host.Open(new MailItem(), true).Show()));
            // Outlook's NewMail event carries no arguments; this stub's Deliver raises it with the
            // mail itself.
            buttons.Controls.Add(Button("Deliver", () => { if (mails.SelectedItem != null) host.Application.Deliver(selected()); }));
            mails.DoubleClick += (s, e) => open();
            Controls.Add(mails);
            Controls.Add(buttons);
        }

        static Button Button(string text, Action click)
        {
            var button = new Button { Text = text, AutoSize = true };
            button.Click += (s, e) => click();
            return button;
        }
    }

    /// <summary>
    /// A mail window. Its ribbons get Load when it opens and Close when it closes; each control shows
    /// its Label, Enabled, Visible, Checked and gallery items as the add-in leaves them.
    /// </summary>
    public class MailWindow : Form
    {
        public readonly Inspector Inspector;
        public readonly OfficeRibbon[] Ribbons;
        public readonly TextBox Body = new TextBox { Dock = DockStyle.Fill, Multiline = true, ScrollBars = ScrollBars.Vertical };
        readonly List<Action> syncs = new List<Action>();

        public MailWindow(Microsoft.Office.Interop.Outlook.Application application, MailItem mail, bool compose, OfficeRibbon[] ribbons)
        {
            Ribbons = ribbons;
            // In Outlook, WordEditor is a Word document; here it reads the body box on each call,
            // so the add-in sees the current text and selection.
            Inspector = new Inspector { CurrentItem = mail, WordEditor = new WordEditor(() => Body.Text, () => Body.SelectedText), Ribbons = ribbons };
            application.Active = Inspector;
            Text = compose ? "Untitled - Message" : mail.Subject;
            Size = new Size(1000, 600);
            Body.Text = mail.Body;
            Body.ReadOnly = !compose;
            Body.TextChanged += (s, e) => mail.Body = Body.Text;
            Controls.Add(Body);

            var header = new TableLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
            if (compose)
            {
                header.Controls.Add(Field("To", mail.To, text => mail.To = text));
                header.Controls.Add(Field("Subject", mail.Subject, text => mail.Subject = text));
            }
            else
            {
                string attached = string.Join("; ", mail.Attachments.Cast<Attachment>().Select(a => a.FileName));
                header.Controls.Add(new Label { AutoSize = true, Text = string.Format("From: {0} <{1}>\nTo: {2}\nSubject: {3}\nReceived: {4}\nAttachments: {5}",
                    mail.SenderName, mail.SenderEmailAddress, mail.To, mail.Subject, mail.ReceivedTime, attached) });
            }
            Controls.Add(header);

            var bar = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true };
            foreach (RibbonGroup group in ribbons.SelectMany(r => r.Tabs).SelectMany(t => t.Groups))
            {
                var box = new GroupBox { Text = group.Label, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink };
                var items = new FlowLayoutPanel { Location = new Point(3, 16), AutoSize = true, FlowDirection = FlowDirection.TopDown, MaximumSize = new Size(0, 110) };
                foreach (RibbonControl control in group.Items) items.Controls.Add(View(control));
                box.Controls.Add(items);
                bar.Controls.Add(box);
            }
            Controls.Add(bar);

            Activated += (s, e) => application.Active = Inspector;
            Load += (s, e) => { foreach (OfficeRibbon r in ribbons) r.RaiseLoad(); Sync(); };
            Shown += (s, e) => Body.Select(0, 0);
            FormClosed += (s, e) =>
            {
                foreach (OfficeRibbon r in ribbons) r.RaiseClose();
                if (application.Active == Inspector) application.Active = null;
            };
        }

        static Control Field(string name, string value, Action<string> changed)
        {
            var box = new TextBox { Text = value, Width = 600 };
            box.TextChanged += (s, e) => changed(box.Text);
            var row = new FlowLayoutPanel { AutoSize = true, WrapContents = false };
            row.Controls.Add(new Label { Text = name, Width = 60 });
            row.Controls.Add(box);
            return row;
        }

        Control View(RibbonControl control)
        {
            Control view;
            Action sync = () => { };
            var gallery = control as RibbonGallery;
            var check = control as RibbonCheckBox;
            var button = control as RibbonButton;
            if (gallery != null)
            {
                var list = new ListBox { Dock = DockStyle.Fill };
                view = new GroupBox { Size = new Size(260, 100) };
                view.Controls.Add(list);
                sync = () => list.DataSource = gallery.Items.Select(i => i.Label).ToList();
            }
            else if (check != null)
            {
                var box = new CheckBox { AutoCheck = false, AutoSize = true, Image = check.Image, TextImageRelation = TextImageRelation.ImageAboveText };
                if (control is RibbonToggleButton) box.Appearance = Appearance.Button;
                view = box;
                sync = () => box.Checked = check.Checked;
            }
            else if (button != null)
                view = new Button { AutoSize = true, Image = button.Image, TextImageRelation = TextImageRelation.ImageAboveText };
            else
                view = new Label { AutoSize = true };
            // The views refresh only after a click here or on Load, so changes the add-in makes to
            // its controls at other times, such as on NewMail, stay unseen until the next Sync,
            // whereas Office shows them at once.
            view.Click += (s, e) => { control.PerformClick(); Sync(); };
            syncs.Add(() =>
            {
                view.Text = control.Label;
                view.Enabled = control.Enabled;
                view.Visible = control.Visible;
                sync();
            });
            return view;
        }

        /// <summary>Shows the controls as the add-in has left them.</summary>
        public void Sync()
        {
            foreach (Action sync in syncs) sync();
        }
    }
}
