/*
 * Records and reads vote counts in SQL Server through stored procedures, connecting with the "dsn"
 * app setting. ballot runs sp_addballot for one id. getballot copies each row of sp_getballot into
 * piaoshu. getps reloads that array and returns one entry. Each call opens its own connection and
 * closes it before returning.
 */
using System;

using System.Data.SqlClient;
using System.Data;
using System.Configuration;


namespace brinolin.data
{
    public class dataconnection
    {
        public SqlConnection conn;
        public dataconnection()
        {
            //构造函数
        }

        /// <summary>
        /// Stores the opened connection in conn and always returns null, so callers use conn.
        /// </summary>
        public object datac()
        {
           //连接字符串
            String constr = ConfigurationSettings.AppSettings["dsn"];
            //创建SQL链接
            conn = new SqlConnection(constr);
            conn.Open();
           return null;
        }
    }

    #region 投票
    public class databallot
    {
        /// <summary>
        /// getballot fills this in row order, one entry per row, with room for eight rows.
        /// </summary>
        public long[] piaoshu = new long[8];
        public databallot()
        {
            //默认构造函数
        }
        public dataconnection  ballot(int id)
        {
            dataconnection conne = new dataconnection();
            //调用连接
            conne.datac();
            //创建语句对象
            SqlCommand cmd = new SqlCommand("sp_addballot", conne.conn);
            //存储过程
            cmd.CommandType = CommandType.StoredProcedure;
            //添加参数
            SqlParameter bid = cmd.Parameters.Add("@btid", SqlDbType.Int, 200);
            //添加值
            bid.Value = id;
            //增加操作
            cmd.ExecuteNonQuery();
            conne.conn.Close();
            return null;
        }

        public object getballot()
        {
           dataconnection conne = new dataconnection();
            //调用连接
            conne.datac();
             //创建语句对象
            SqlCommand cmd = new SqlCommand("sp_getballot", conne.conn);
            //数据读取对象
            SqlDataReader rd;
            //执行操作
            rd = cmd.ExecuteReader();
            int i = 0;
            while (rd.Read())
            {
                // Reads column index 1 as a 64-bit integer, so that column must be bigint.
                piaoshu[i] = rd.GetInt64(1);
                i++;
            }
            rd.Close();
  
            conne.conn.Close();
            return null;
        }

        public object getps(short i)
        {
            getballot();
            // Values 0 to 5 select their own entry. Any other value, such as 7, 9 or -1, returns
            // piaoshu[6].
            if (i == 0)
                return piaoshu[0];
            else if (i == 1)
                return piaoshu[1];
            else if (i == 2)
                return piaoshu[2];
            else if (i == 3)
                return piaoshu[3];
            else if (i == 4)
                return piaoshu[4];
            else if (i == 5)
                return piaoshu[5];
            else
                return piaoshu[6];
        }
    }

    #endregion
}
