/*
 * Stores spot reports in a SQLite file under info.cwd, using System.Data.SQLite on Windows and
 * Mono.Data.Sqlite elsewhere, and every public method branches on that choice. The SPOTS table is
 * created once, when the file is missing. Callers then call open, optionally BeginTransaction, any
 * number of write or read calls, then Commit and close. All of these work against the single
 * connection held in a field.
 */
using Mono.Data.Sqlite;
using System;
using System.Data.SQLite;
using System.Linq;

namespace wsprlinux
{
    class MYSQL
    {
        private SqliteConnection connection;
        private SQLiteConnection Wconnection;
        private int ostype = 0; // 0 unknown  1 Windows  2 Linux
        string dbfile = "wspr2.dt";

        private SQLiteTransaction Wtranscation;
        private SqliteTransaction transcation;

        public MYSQL()
        {
            OperatingSystem os = Environment.OSVersion;
            // Any OS version string containing "indow" picks the System.Data.SQLite branch; every
            // other platform takes the Mono.Data.Sqlite branch.
            if (os.VersionString.Contains("indow"))
                ostype = 1;
            else
                ostype = 2;

            createDatabase();
        }
        private void createDatabase()
        {
            // Runs only when the file is absent, so an existing file is used as it is and its
            // schema is never checked.
            if (!System.IO.File.Exists(info.cwd + "/" + dbfile))
            {
                // Create file dbfile
                SQLiteConnection.CreateFile(info.cwd + "/" + dbfile);
                open();
                // create Table SPOTS
                string cmd = "CREATE TABLE SPOTS ( datetime INTEGER NOT NULL, call TEXT NOT NULL, qrg INTEGER NOT NULL, snr INTEGER, qthloc TEXT, dBm INTEGER, reporter TEXT NOT NULL, rptr_qthloc TEXT, distance INTEGER, PRIMARY KEY(datetime,call,qrg,reporter))";
                write(cmd);

                close();
            }
        }

        /// <summary>
        /// Each call creates a fresh connection in the field for the current platform. It must come
        /// before write, read or BeginTransaction, which all dereference that field.
        /// </summary>
        public void open()
        {
            string datasource = info.cwd + "/" + dbfile;
            string connectstring = "Data Source=" + datasource + ";Version=3;New=False;Compress=True;";
            if (ostype == 1)
            {
                Wconnection = new SQLiteConnection(connectstring);
                Wconnection.Open();
                return;
            }
            connection = new SqliteConnection(connectstring);
            connection.Open();
        }
        /// <summary>
        /// Closes and disposes the connection made by open, so open must be called again before any
        /// further use.
        /// </summary>
        public void close()
        {
            if (ostype == 1)
            {
                Wconnection.Close();
                Wconnection.Dispose();
                return;
            }
            connection.Close();
            connection.Dispose();
        }
        public void BeginTransaction()
        {
            if (ostype == 1)
            {
                Wtranscation = Wconnection.BeginTransaction();
                return;
            }
            transcation = connection.BeginTransaction();
        }
        /// <summary>
        /// Commits and disposes the transaction, so each Commit needs its own BeginTransaction
        /// first.
        /// </summary>
        public void Commit()
        {
            if (ostype == 1)
            {
                Wtranscation.Commit();
                Wtranscation.Dispose();
                return;
            }
            transcation.Commit();
            transcation.Dispose();
        }
        /// <summary>
        /// Runs a statement that returns no rows. Any failure is printed to the console tagged
        /// "sqlitewr1" and swallowed, so callers are not told it failed.
        /// </summary>
        public void write(string cmd)
        {
            try
            {
                if (ostype == 1)
                {
                    using (var db = Wconnection.CreateCommand())
                    {
                        db.CommandText = cmd;
                        db.ExecuteNonQuery();
                        return;
                    }
                }
                using (var db = connection.CreateCommand())
                {
                    db.CommandText = cmd;
                    db.ExecuteNonQuery();
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("sqlitewr1: " + e.ToString());
            }
        }
        public void write(CallListEntry ce)
        {
            try
            {
                // A spot whose key already exists is skipped without error, so importing the same
                // reports twice still leaves one row each.
                string cmd = "INSERT OR IGNORE INTO SPOTS(datetime,call,qrg,snr,qthloc,dBm,reporter,rptr_qthloc,distance) VALUES(@datetime,@call,@qrg,@snr,@qthloc,@dBm,@reporter,@rptr_qthloc,@distance)";
                System.Data.Common.DbCommand db;
                if (ostype == 1)
                    db = Wconnection.CreateCommand();
                else
                    db = connection.CreateCommand();
                using (db)
                {
                    db.CommandText = cmd;
                    addParameter(db, "@datetime", ce.itime);
                    addParameter(db, "@call", ce.call);
                    addParameter(db, "@qrg", ce.qrgHz);
                    addParameter(db, "@snr", ce.snr);
                    addParameter(db, "@qthloc", ce.qthloc);
                    addParameter(db, "@dBm", ce.dBm);
                    addParameter(db, "@reporter", ce.reporter);
                    addParameter(db, "@rptr_qthloc", ce.rptr_qthloc);
                    addParameter(db, "@distance", ce.distance);
                    db.ExecuteNonQuery();
                }
            }
            catch (Exception e)
            {
                Console.WriteLine("sqlitewr2: " + e.ToString());
            }
        }
        /// <summary>
        /// Builds the parameter through the provider-neutral DbCommand, so the same code serves
        /// both SQLite libraries.
        /// </summary>
        private static void addParameter(System.Data.Common.DbCommand db, string name, object value)
        {
            System.Data.Common.DbParameter p = db.CreateParameter();
            p.ParameterName = name;
            // Null becomes an empty string, so a null call or reporter is stored as "" in the NOT
            // NULL columns instead of failing the insert.
            p.Value = value ?? "";
            db.Parameters.Add(p);
        }
        /// <summary>
        /// Fills a DataTable with the query result; unlike write, exceptions are not caught here
        /// and reach the caller.
        /// </summary>
        public System.Data.DataTable read(string cmd)
        {
            System.Data.DataTable dataTable = new System.Data.DataTable();
            if (ostype == 1)
            {
                using (var db = Wconnection.CreateCommand())
                {
                    db.CommandText = cmd;
                    using (var adapter = new SQLiteDataAdapter(db))
                    {
                        adapter.Fill(dataTable);
                    }
                }
            }
            else
            {
                using (var db = connection.CreateCommand())
                {
                    db.CommandText = cmd;
                    using (var adapter = new SqliteDataAdapter(db))
                    {
                        adapter.Fill(dataTable);
                    }
                }
            }

            return dataTable;
        }
    }
}
