/*
 * Runs the file, query and save services of a server process that ServerFixture starts once for
 * the whole class, and each call goes through a remoting proxy. All tests share one data folder
 * and one database, so what one test writes stays there for the others. ListsAndCounts relies on
 * no other test writing under CVDatabase. The last check of QueryAndSave holds only while Users
 * starts empty.
 */
using System;
using System.Data;
using System.IO;
using Xunit;

namespace RSDBService1.Tests
{
    public class ProxyTests : IClassFixture<ServerFixture>
    {
        readonly ServerFixture server;
        readonly RSFiles1 files;

        public ProxyTests(ServerFixture server)
        {
            this.server = server;
            files = server.Get<RSFiles1>();
        }

        [Fact]
        public void FilesRoundTrip()
        {
            Assert.True(files.SaveFile(@"Vacancies\122026\cv.pdf", new byte[] { 1, 2, 3 }));
            // The backslash reference must land as nested folders under the server's data folder.
            Assert.True(File.Exists(Path.Combine(server.DataFolder, "Vacancies", "122026", "cv.pdf")));
            Assert.Equal(new byte[] { 1, 2, 3 }, files.GetFile(@"Vacancies\122026\cv.pdf"));
            Assert.True(files.SaveStringToFile("body text", @"LogData\122026\1.txt"));
            Assert.Equal("body text", files.GetFileAsString(@"LogData\122026\1.txt"));
            // The target month folder does not exist yet, so the move has to create it.
            Assert.True(files.MoveFile(@"LogData\122026\1.txt", @"LogData\012027\1.txt"));
            Assert.False(files.FileExists(@"LogData\122026\1.txt"));
            Assert.True(files.DeleteFile(@"LogData\012027\1.txt"));
            Assert.False(files.FileExists(@"LogData\012027\1.txt"));
            // A second delete of the same file gives false, not an exception.
            Assert.False(files.DeleteFile(@"LogData\012027\1.txt"));
        }

        [Fact]
        public void DataSetsRoundTrip()
        {
            var ds = new DataSet("Saved");
            DataTable table = ds.Tables.Add("Jobs");
            table.Columns.Add("Title");
            table.Columns.Add("Count", typeof(int));
            table.Rows.Add("Welder", 3);
            Assert.True(files.SaveDataSet(@"Sets\jobs.xml", ds));
            DataTable back = files.GetDataSet(@"Sets\jobs.xml").Tables["Jobs"];
            // Count keeps its int type only because the dataset is saved with its schema; read
            // back without one, the column would come back as text.
            Assert.Equal(typeof(int), back.Columns["Count"].DataType);
            Assert.Equal("Welder", back.Rows[0]["Title"]);
        }

        [Fact]
        public void ListsAndCounts()
        {
            files.SaveFile(@"CVDatabase\112026\smith.doc", new byte[] { 1 });
            files.SaveFile(@"CVDatabase\122026\jones.pdf", new byte[] { 1 });
            files.SaveFile(@"Templates\letter.dot", new byte[] { 1 });
            // Counts the CV files in every month folder but nothing outside CVDatabase.
            Assert.Equal(2, files.GetCVsCount());
            DataTable list = files.GetCVList("*.pdf");
            Assert.Equal(1, list.Rows.Count);
            Assert.Equal(@"CVDatabase\122026\jones.pdf", list.Rows[0]["Ref"]);
            Assert.Equal(new object[] { "letter.dot" }, files.GetTemplatesList("Templates").ToArray());
        }

        [Fact]
        public void PingAndKey()
        {
            Assert.Equal(Environment.MachineName, files.Ping());
            // The key ends with the year less 2000 and the unpadded day of the year.
            string suffix = "-" + (DateTime.Now.Year - 2000) + DateTime.Now.DayOfYear;
            Assert.Matches(@"^\d{6}-\d{4}" + suffix + "$", files.GetStringKey());
        }

        [Fact]
        public void QueryAndSave()
        {
            var query = server.Get<RSServer1>();
            DataTable users = query.SQLQuery("Select * From Users");
            Assert.Equal("ShortUser", users.PrimaryKey[0].ColumnName);
            // The table from SQLQuery has no name, and SaveData builds its Select from TableName.
            users.TableName = "Users";
            var ds = new DataSet();
            ds.Tables.Add(users);
            // Values go in column order with ShortUser first, and Rows.Find below needs the
            // primary key that the query set.
            users.Rows.Add("JB", "Jane Brown");
            Assert.True(server.Get<RSSave1>().SaveData(ds));
            // Marks the inserted row unchanged, so the next SaveData sends only the update and
            // does not insert JB again.
            users.AcceptChanges();
            users.Rows.Find("JB")["Username"] = "Jane Black";
            server.Get<RSSave1>().SaveData(ds);
            Assert.Equal("Jane Black", query.SQLQuery("Select Username From Users Where ShortUser = 'JB'").Rows[0][0]);
            users.AcceptChanges();
            users.Rows.Find("JB").Delete();
            server.Get<RSSave1>().SaveData(ds);
            Assert.Equal(0, query.SQLQuery("Select * From Users").Rows.Count);
        }
    }
}
