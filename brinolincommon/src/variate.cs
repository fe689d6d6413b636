/*
 * Holds SQL Server ADO.NET connection, command, reader and adapter objects as public fields.
 */
using System.Data.SqlClient;

namespace brinolin.common
{
    public class variate
    {
        public SqlConnection[] myconnection;  //数据库连接
        public SqlCommand mycommand;
        public SqlDataReader myread;
        public SqlDataAdapter myadapter;
    }
}
