/*
 * Loads the article list for one class into a DataSet. It calls sp_getnewarticle with the class
 * character as @nameclass, fills a table named "article" through a SqlDataAdapter, and returns the
 * DataSet boxed as object.
 */
using System;


using System.Data.SqlClient;
using System.Data;
namespace brinolin.data
{
    public class datalist1
    {
        public datalist1()
        {
        }
        public object getlist(char aclass)
        {
            DataSet ds = new DataSet();
            dataconnection con = new dataconnection();
               //调用打开方法
            con.datac();
            //DataAdapter
            SqlDataAdapter cmd = new SqlDataAdapter();
            //新建selete命令

            cmd.SelectCommand = new SqlCommand("sp_getnewarticle", con.conn);
            //类型
            cmd.SelectCommand.CommandType = CommandType.StoredProcedure;
            //添加参数
            System.Data.SqlClient.SqlParameter acla = cmd.SelectCommand.Parameters.Add("@nameclass", SqlDbType.Char, 200);
            acla.Value = aclass;
            //执行选择并输出参数ds
            cmd.Fill(ds, "article");
            con.conn.Close();
            // Callers find the rows in the "article" table of the returned DataSet.
            return ds;

        }
    }

}
