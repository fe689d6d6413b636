/*
 * Checks a user name and password by running sp_log with both as Char(240) parameters. Any
 * returned row counts as a match: the method then returns the given name, and otherwise it returns
 * null.
 */
using System;


using System.Data.SqlClient;
using System.Data;
/// <summary>
/// logon 的摘要说明
/// </summary>
namespace brinolin.data
{
    public class logon1
    {
        public logon1()
        {
        }
        public object logon(string name, string pwd)
        {
            //数据连接类，用于提供数据连接
            dataconnection con = new dataconnection();

            //调用打开方法
            con.datac();

           
            object tfname=null;
            //用数据连接对象创建SqlCommand对象
            SqlCommand cmd = new SqlCommand("sp_log", con.conn);
            //类型
            cmd.CommandType = CommandType.StoredProcedure;
            //添加参数
            
            SqlParameter usern= cmd.Parameters.Add("@username", SqlDbType.Char, 240);
            //添加参数值
            usern.Value = name;
            SqlParameter pasw = cmd.Parameters.Add("@password", SqlDbType.Char, 240);
            //添加值
            pasw.Value = pwd;
            //数据读取对象
            SqlDataReader rd;
            //执行操作
            rd = cmd.ExecuteReader();
            // Only whether a first row exists matters, and its columns are never read. For
            // example, logon("a", "b") returns "a" whenever sp_log yields any row for that pair.
            if (rd.Read())
            {
                tfname = name;
                con.conn.Close();
            }
            else
            {
                
                
                con.conn.Close();
              

            }
            return tfname;
        }
    }
}
