using System.Data.SQLite;
using System.IO;
using Xunit;

namespace SpreadsheetLight.Tests
{
    public class SQLiteTests
    {
        // 039 ASHRAEWeatherDatabaseWrapper ("Data Source=..;Version=3;") and 013 TPDi ("Uri=file:..") connections:
        // create, insert with parameters, query with a parameter.
        [Fact]
        public void DatabaseOpenedAndQueriedUnderMono()
        {
            string path = Path.Combine(Path.GetTempPath(), "sqlite_test.db");
            if (File.Exists(path)) File.Delete(path);
            using (var conn = new SQLiteConnection(string.Format("Data Source={0};Version=3;", path)))
            {
                conn.Open();
                new SQLiteCommand("CREATE TABLE Boilers (Name TEXT, Efficiency REAL)", conn).ExecuteNonQuery();
                var insert = new SQLiteCommand("INSERT INTO Boilers VALUES (@BoilerName, @Eff)", conn);
                insert.Parameters.AddWithValue("@BoilerName", "B1");
                insert.Parameters.AddWithValue("@Eff", 0.91);
                Assert.Equal(1, insert.ExecuteNonQuery());
            }
            using (var conn = new SQLiteConnection("Uri=file:" + path))
            {
                conn.Open();
                var cmd = new SQLiteCommand("SELECT Efficiency FROM Boilers WHERE Name = @BoilerName", conn);
                cmd.Parameters.AddWithValue("@BoilerName", "B1");
                using (SQLiteDataReader rdr = cmd.ExecuteReader())
                {
                    Assert.True(rdr.Read());
                    Assert.Equal(0.91, rdr.GetDouble(0));
                }
            }
        }
    }
}
