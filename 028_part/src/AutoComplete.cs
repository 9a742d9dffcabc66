/*
 * Answers autocomplete requests: for a field number 1 to 5 it takes a SQL template stored in the
 * session, opens an Oracle connection from session credentials, fills the typed prefix into the
 * template and returns the non-null values of each row's last column. GetAutoCompleteResult drives
 * the flow, calling OpenRenritorConnection, then GetSQLStatement, then FormatSQLStatement, and
 * closes and disposes the shared connection field before returning. Missing credentials, a missing
 * template or a query failure yield an empty or partial list rather than an error.
 */
using System;
using System.Collections;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.Services;
using System.Data.OleDb;
using Renritor.Data.Provider;

[WebService(Namespace = "http://tempuri.org/")]
[WebServiceBinding(ConformsTo = WsiProfiles.BasicProfile1_1)]
public class AutoComplete : System.Web.Services.WebService
{
    /// <summary>
    /// Created only when it is null and the session holds a user name and password; later calls on
    /// the same instance reuse it.
    /// </summary>
    private Connection connection;
    private string sqlStatement;

    [WebMethod(EnableSession = true)]
    public ArrayList GetAutoCompleteResult(string prefix, int fieldNumber)
    {
        int i = 0;
        ArrayList arrayList = new ArrayList();

        OpenRenritorConnection();

        sqlStatement = GetSQLStatement(fieldNumber);

        // An unknown field number or a missing session template gives an empty statement, and
        // missing credentials leave the connection null; either way no query runs and an empty
        // list is returned.
        if (!String.IsNullOrEmpty(sqlStatement) && connection != null)
        {
            if (!connection.IsOpen)
            {
                connection.Open();
            }

            try
            {
                string overLaySql = FormatSQLStatement(sqlStatement, prefix);
                using (Command command = new Command(overLaySql, connection))
                using (DataReader reader = command.ExecuteReader())
                {
                    // The column index is fixed at the last column, so for a three-column result
                    // only column 2 is read; the loop advances only through Read.
                    for (int readerField = reader.FieldCount - 1; reader.Read(); )
                    {
                        if (!reader.IsDBNull(readerField))
                        {
                            arrayList.Add(reader.GetString(readerField));
                            i++;
                        }
                    }
                }
            }
            catch
            {
                // Any failure, such as a malformed template or a non-string column, returns the
                // values collected so far, and finally still closes the connection.
                return arrayList;
            }
            finally
            {
                if (connection != null && connection.IsOpen)
                {
                    connection.Close();
                    connection.Dispose();
                }
            }
        }

        // Reached when the query was skipped after the connection had been opened, so it is still
        // closed and disposed here.
        if (connection != null && connection.IsOpen)
        {
            connection.Close();
            connection.Dispose();
        }

        return arrayList;
    }

    private void OpenRenritorConnection()
    {
        string userName = "";
        string password = "";
        string serviceName = "";

        if (Session["DocumentUserName"] != null)
        {
            userName = Session["DocumentUserName"].ToString();
        }

        if (Session["DocumentPassword"] != null)
        {
            password = Session["DocumentPassword"].ToString();
        }

        if (Session["DocumentServicename"] != null)
        {
            serviceName = Session["DocumentServicename"].ToString();
        }

        if (connection == null && !String.IsNullOrEmpty(userName) && !String.IsNullOrEmpty(password))
        {
            ConnectionIdentifier.Oracle connectionIdentifier = ConnectionIdentifier.Create<ConnectionIdentifier.Oracle>();

            connectionIdentifier.UserName = userName;
            connectionIdentifier.Password = password;
            connectionIdentifier.ServiceName = serviceName;

            connection = new Connection(connectionIdentifier, true);
        }

        if (connection != null && !connection.IsOpen)
        {
            connection.Open();
        }
    }

    private string FormatSQLStatement(string sql, string arg)
    {
        // A template containing "like" anywhere, in any case, treats the prefix as comma-separated
        // parts: part i fills placeholder {i}, and the last non-empty part gets a trailing % for a
        // prefix match. For "ab,,cd", {0} becomes ab, {2} becomes cd% and {1} is left in place.
        if (sql.ToLower().Contains("like"))
        {
            char[] delimiterChars = { ',' };
            string[] splittedArg = arg.Split(delimiterChars);
            int lastIndex = 0;

            // index of the last splitted arg
            for (int i = 0; i < splittedArg.Length; i++)
            {
                if (!String.IsNullOrEmpty(splittedArg[i]))
                {
                    lastIndex = i;
                }
            }

            for (int i = 0; i < splittedArg.Length; i++)
            {
                if (!String.IsNullOrEmpty(splittedArg[i]) && sql.IndexOf("{" + i + "}") != -1)
                {
                    if (i.Equals(lastIndex))
                    {
                        sql = sql.Replace("{" + i + "}", EscapeSqlLiteral(splittedArg[i]) + '%');
                    }
                    else
                    {
                        sql = sql.Replace("{" + i + "}", EscapeSqlLiteral(splittedArg[i]));
                    }
                }
            }

            return sql;
        }

        // Otherwise the whole prefix fills {0}, and no wildcard is added.
        return String.Format(sql, EscapeSqlLiteral(arg));
    }

    /// <summary>
    /// Doubles single quotes so the value stays within a quoted literal, turning O'Neil into
    /// O''Neil; null passes through.
    /// </summary>
    private static string EscapeSqlLiteral(string value)
    {
        return value == null ? null : value.Replace("'", "''");
    }

    private string GetSQLStatement(int fieldNumber)
    {
        string statement = String.Empty;

        switch (fieldNumber)
        {
            case 1:
                if (Session["SelectStatement1"] != null)
                {
                    statement = Session["SelectStatement1"].ToString();
                }
                break;
            case 2:
                if (Session["SelectStatement2"] != null)
                {
                    statement = Session["SelectStatement2"].ToString();
                }
                break;
            case 3:
                if (Session["SelectStatement3"] != null)
                {
                    statement = Session["SelectStatement3"].ToString();
                }
                break;
            case 4:
                if (Session["SelectStatement4"] != null)
                {
                    statement = Session["SelectStatement4"].ToString();
                }
                break;
            case 5:
                if (Session["SelectStatement5"] != null)
                {
                    statement = Session["SelectStatement5"].ToString();
                }
                break;
        }

        return statement;
    }

}
