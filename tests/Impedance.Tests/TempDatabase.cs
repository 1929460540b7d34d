using System;
using System.IO;
using EvtatroDataAccess;

namespace Impedance.Tests
{
    /// <summary>
    /// Points OleHelper at a fresh database in a temporary folder, made from the shipped schema
    /// (Data/GI.sql beside the test assembly) on first use; puts the old settings back and deletes
    /// the folder on Dispose.
    /// </summary>
    public sealed class TempDatabase : IDisposable
    {
        private readonly string oldConnection = OleHelper.ConnectionString;
        private readonly string oldSchema = OleHelper.SchemaFile;

        /// <summary>Folder holding the database file.</summary>
        public string Folder { get; } = Path.Combine(Path.GetTempPath(), "gi-" + Guid.NewGuid().ToString("N"));

        public TempDatabase()
        {
            Directory.CreateDirectory(Folder);
            OleHelper.SchemaFile = Path.Combine(Path.GetDirectoryName(typeof(TempDatabase).Assembly.Location), "Data", "GI.sql");
            OleHelper.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + Path.Combine(Folder, "GI.mdb");
        }

        public void Dispose()
        {
            OleHelper.ConnectionString = oldConnection;
            OleHelper.SchemaFile = oldSchema;
            try { Directory.Delete(Folder, true); } catch (IOException) { }
        }
    }
}
