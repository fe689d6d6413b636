/*
 * Runs four stored procedures against SQL Server: adding an article, adding to an article's hint
 * count, reading one article by id, and adding a user. Each method makes its own dataconnection,
 * calls datac on it, then builds a SqlCommand of type StoredProcedure on its conn with typed
 * parameters. Every method closes the connection in a finally block, so it is closed even when the
 * command throws. Callers get back a boxed row count, null, or an object array.
 */
using System;

using System.Text;
using System.Data.SqlClient;
using System.Data;

using brinolin.data;

/// <summary>
/// ArticleStore 的摘要说明
/// </summary>

    public class ArticleStore
    {
        public ArticleStore()
        {
        }
        /// <summary>
        /// Returns the count from ExecuteNonQuery, boxed as a short. That count is -1 when the
        /// procedure reports none, for example under SET NOCOUNT ON.
        /// </summary>
        public object addarticle(string title, Char sort, string content)
        {
             //调用SqlConnection类
            dataconnection conn = new dataconnection();

            
            conn.datac();
            //调用语句对象
            short i;
            SqlCommand cmd = new SqlCommand("sp_addarticle", conn.conn);
            //创建存储过程
            cmd.CommandType = CommandType.StoredProcedure;
            //流入第一个参数
            SqlParameter titl = cmd.Parameters.Add("@title", SqlDbType.NChar, 500);
            //赋值
            titl.Value = title;
            //流入第二个参数
            SqlParameter sor = cmd.Parameters.Add("@sort", SqlDbType.Char, 8);
            sor.Value = sort;
            //流入第三个参数
            SqlParameter cont = cmd.Parameters.Add("@content", SqlDbType.NText, 5000);
            cont.Value = content;
            try
            {
                // The checked cast throws OverflowException for a count above 32767 instead of
                // wrapping to a negative number, and the finally block still closes the
                // connection.
                i = checked((short)cmd.ExecuteNonQuery());
            }
            finally
            {
                conn.conn.Close();
            }
            return i;
        }

        /// <summary>
        /// The string id is bound to a BigInt parameter, so a value that isn't a whole number fails
        /// when the command runs. The method always returns null, whatever count the procedure
        /// reports.
        /// </summary>
        public object addHints(string id)
        {
            //调用SqlConnection类
            dataconnection conn = new dataconnection();
            conn.datac();
            //调用语句对象
            short i;
            SqlParameter artid;
            SqlCommand cmd = new SqlCommand("sp_addHints", conn.conn);
            //创建存储过程
            cmd.CommandType = CommandType.StoredProcedure;
            //流入第一个参数
            artid = cmd.Parameters.Add("@articleid", SqlDbType.BigInt, 500);
            artid.Value = id;

            try
            {
                i = checked((short)cmd.ExecuteNonQuery());
            }
            finally
            {
                conn.conn.Close();
            }
            return null;
        }

        /// <summary>
        /// Returns null when the procedure gives no row. Otherwise only the first row is read, as {
        /// title, content, hints, date } taken from columns 1, 2, 7 and 3, so an article with hints
        /// 12 gives a long 12 at index 2.
        /// </summary>
        public object getArticle(string id)
        {
             //调用SqlConnection类
            dataconnection conn = new dataconnection();
            conn.datac();
            //调用语句对象
            SqlCommand cmd;
            cmd = new SqlCommand("sp_getArticleById", conn.conn);
            //创建存储过程
            cmd.CommandType = CommandType.StoredProcedure;
            object article = null;
            SqlParameter artid = cmd.Parameters.Add("@articleid", SqlDbType.BigInt);
            artid.Value = id;
            SqlDataReader rd;
            try
            {
                rd = cmd.ExecuteReader();

                if (rd.Read())
                {
                    string title = rd.GetString(1);
                    string content = rd.GetString(2);

                    // GetInt32 does no conversion, so column 7 must be an int; the value is then
                    // widened to long.
                    long hints = rd.GetInt32(7);
                    DateTime date = rd.GetDateTime(3);
                    article = new object[] { title, content, hints, date };
                    rd.Close();
                }
            }
            finally
            {
                conn.conn.Close();
            }
            return article;

        }

        public object adduser(string name, string pwd, string qq, string web, string mail)
        {
            //调用SqlConnection类
            dataconnection conn = new dataconnection();
            conn.datac();
            //调用语句对象
            SqlCommand cmd;
            cmd = new SqlCommand("sp_adduser2", conn.conn);
            //创建存储过程
            cmd.CommandType = CommandType.StoredProcedure;
            //流入第一个参数
            SqlParameter n = cmd.Parameters.Add("@username", SqlDbType.Char, 40);
            n.Value = name;

            //流入第二个参数
            SqlParameter pa = cmd.Parameters.Add("@pwd", SqlDbType.Char, 40);
            pa.Value = pwd;

            //流入第三个参数
            SqlParameter q = cmd.Parameters.Add("@qq", SqlDbType.Char);
            // With no size given, SqlClient takes this parameter's size from the length of the
            // assigned string.
            q.Value = qq;

            //流入第四个参数
            SqlParameter w = cmd.Parameters.Add("@web", SqlDbType.Char, 40);
            w.Value = web;

            //流入第五个参数
            SqlParameter m = cmd.Parameters.Add("@emial", SqlDbType.Char, 40);
            // The value is bound under the name @emial, which has to match the parameter name the
            // procedure declares.
            m.Value = mail;

            try
            {
                cmd.ExecuteNonQuery();
            }
            finally
            {
                conn.conn.Close();
            }
            return null;
        }

    }
