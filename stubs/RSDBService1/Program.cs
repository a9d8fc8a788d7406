// RS server stand-in: replaces the RS server's remoting services (files, queries, saves) for the
// add-in and the RSDBService1 proxies. Files live in a data folder, data in a SQLite database there.
// Usage: mono RSDBService1.exe [port, default 8085] [tcp|http, default tcp] [data folder, default RSData]
using System;
using System.Collections;
using System.Data;
using System.IO;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Remoting.Channels.Tcp;
using System.Threading;
using Mono.Data.Sqlite;

namespace RSDBService1
{
    public static class Program
    {
        public static string DataFolder;
        static string database;

        static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 8085;
            string protocol = args.Length > 1 ? args[1] : "tcp";
            DataFolder = Path.GetFullPath(args.Length > 2 ? args[2] : "RSData");
            Directory.CreateDirectory(DataFolder);
            database = Path.Combine(DataFolder, "RS.db");
            if (!File.Exists(database))
            {
                using (var conn = Open())
                using (var cmd = new SqliteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")), conn))
                    cmd.ExecuteNonQuery();
            }
            IChannel channel = protocol == "http" ? (IChannel)new HttpChannel(port) : new TcpChannel(port);
            ChannelServices.RegisterChannel(channel, false);
            foreach (Type type in new[] { typeof(RSFiles1), typeof(RSServer1), typeof(RSSave1) })
                RemotingConfiguration.RegisterWellKnownServiceType(type, type.Name, WellKnownObjectMode.Singleton);
            Console.WriteLine("RS server stand-in at {0}://localhost:{1}/, data in {2}", protocol, port, DataFolder);
            Thread.Sleep(Timeout.Infinite);
        }

        public static SqliteConnection Open()
        {
            var conn = new SqliteConnection("Data Source=" + database);
            conn.Open();
            return conn;
        }

        /// <summary>The full path of a file reference, which the add-in writes with backslashes.</summary>
        public static string Map(string fileRef)
        {
            return Path.Combine(DataFolder, fileRef.Replace('\\', Path.DirectorySeparatorChar));
        }

        public static string Prepare(string fileRef)
        {
            string path = Map(fileRef);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            return path;
        }
    }

    public class RSFiles1 : MarshalByRefObject
    {
        static readonly Random random = new Random();

        public string GetFileAsString(string FileRef) { return File.ReadAllText(Program.Map(FileRef)); }

        public bool SaveStringToFile(string sText, string FileRef)
        {
            File.WriteAllText(Program.Prepare(FileRef), sText);
            return true;
        }

        public bool SaveFile(string FileRef, byte[] Content)
        {
            File.WriteAllBytes(Program.Prepare(FileRef), Content);
            return true;
        }

        public byte[] GetFile(string FileRef) { return File.ReadAllBytes(Program.Map(FileRef)); }

        public bool FileExists(string Filename) { return File.Exists(Program.Map(Filename)); }

        public bool DeleteFile(string Filename)
        {
            if (!FileExists(Filename)) return false;
            File.Delete(Program.Map(Filename));
            return true;
        }

        public bool MoveFile(string Source, string Target)
        {
            if (!FileExists(Source)) return false;
            File.Move(Program.Map(Source), Program.Prepare(Target));
            return true;
        }

        public string Ping() { return Environment.MachineName; }

        string[] CVFiles(string pattern)
        {
            string folder = Program.Map("CVDatabase");
            return Directory.Exists(folder) ? Directory.GetFiles(folder, pattern, SearchOption.AllDirectories) : new string[0];
        }

        public DataTable GetCVList(string Selection)
        {
            var table = new DataTable("CVList");
            table.Columns.Add("Filename");
            table.Columns.Add("Ref");
            foreach (string file in CVFiles(Selection))
                table.Rows.Add(Path.GetFileName(file), file.Substring(Program.DataFolder.Length + 1).Replace(Path.DirectorySeparatorChar, '\\'));
            return table;
        }

        public int GetCVsCount() { return CVFiles("*").Length; }

        public ArrayList GetTemplatesList(string folder)
        {
            var names = new ArrayList();
            foreach (string file in Directory.GetFiles(Program.Map(folder)))
                names.Add(Path.GetFileName(file));
            return names;
        }

        public DataSet GetDataSet(string FileRef)
        {
            var ds = new DataSet();
            ds.ReadXml(Program.Map(FileRef));
            return ds;
        }

        public bool SaveDataSet(string FileRef, DataSet ds)
        {
            ds.WriteXml(Program.Prepare(FileRef), XmlWriteMode.WriteSchema);
            return true;
        }

        public string GetStringKey()
        {
            lock (random)
                return random.Next(100000, 999999) + "-" + random.Next(1000, 9999) + "-" + (DateTime.Now.Year - 2000) + DateTime.Now.DayOfYear;
        }
    }

    public class RSServer1 : MarshalByRefObject
    {
        /// <summary>Runs a SELECT and returns its rows with the table's key information.</summary>
        public DataTable SQLQuery(string sql)
        {
            using (var conn = Program.Open())
            using (var adapter = new SqliteDataAdapter(sql, conn))
            {
                adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                var table = new DataTable();
                adapter.Fill(table);
                return table;
            }
        }
    }

    public class RSSave1 : MarshalByRefObject
    {
        /// <summary>Writes every added, changed and deleted row of each table back, all or none.</summary>
        public bool SaveData(DataSet ds)
        {
            using (var conn = Program.Open())
            using (var transaction = conn.BeginTransaction())
            {
                foreach (DataTable table in ds.Tables)
                {
                    DataTable changes = table.GetChanges();
                    if (changes == null) continue;
                    using (var adapter = new SqliteDataAdapter("Select * From " + table.TableName, conn))
                    using (new SqliteCommandBuilder(adapter))
                        adapter.Update(changes);
                }
                transaction.Commit();
            }
            return true;
        }
    }
}
