/*
 * Runs frmAutomaticTamdid against the PostgreSQL database named by TozinConnectionString, after
 * resetting the licence table to one known row. It expects the form to show the row's three keys
 * and the server's current date. A click on btn_tamdidNext should disable the button and log that
 * the next renewal date was not received, and the row must stay exactly as it was.
 */
using System.Configuration;
using System.Windows.Forms;
using Npgsql;
using TozinPelledor;
using WebApplication1TowzinTonage;
using Xunit;

public class frmAutomaticTamdidTests
{
    /// <summary>
    /// Binds k1, k2 and k3 on every call so that the INSERT can use them; the other statements do
    /// not refer to them.
    /// </summary>
    static object Scalar(string sql)
    {
        using (var connection = new NpgsqlConnection(ConfigurationManager.ConnectionStrings["TozinConnectionString"].ConnectionString))
        using (var command = new NpgsqlCommand(sql, connection))
        {
            command.Parameters.AddWithValue("k1", "1001");
            command.Parameters.AddWithValue("k2", "2002");
            command.Parameters.AddWithValue("k3", "3003");
            connection.Open();
            return command.ExecuteScalar();
        }
    }

    [Fact]
    public void OpensWithTheLicenceRowAndTheRenewalServiceRefuses()
    {
        Scalar("DELETE FROM \"oLegalValue\"; INSERT INTO \"oLegalValue\" (xk1, xk2, xk3, \"xExpD\", \"xT\") VALUES (@k1, @k2, @k3, '1405/01/01', 1)");
        // The whole row as JSON, compared again at the end, shows that no column changed.
        string row = (string)Scalar("SELECT row_to_json(o)::text FROM \"oLegalValue\" o");
        frmMain.xUser = "user";
        frmMain.xPass = "pass";
        using (var form = new frmAutomaticTamdid())
        {
            form.Show();
            Application.DoEvents();
            Control Find(string name) => form.Controls.Find(name, true)[0];

            Assert.Equal("1001", Find("txtk1").Text);
            Assert.Equal("2002", Find("txtk2").Text);
            Assert.Equal("3003", Find("txtk3").Text);
            // The expected date comes from the database server's clock, formatted YYYY/MM/DD.
            Assert.Equal(Scalar("SELECT to_char(current_date, 'YYYY/MM/DD')"), Find("txtDate").Text);

            ((Button)Find("btn_tamdidNext")).PerformClick();
            Assert.False(Find("btn_tamdidNext").Enabled);
            Assert.Contains("تاريخ بعدي تمديد دريافت نشد", Find("tbLog").Text);
        }
        Assert.Equal(row, Scalar("SELECT row_to_json(o)::text FROM \"oLegalValue\" o"));
    }
}
