/*
 * Reads and writes member records in the "[member]" table, through the connection and query
 * helpers inherited from CDatabase. Passwords are stored as uppercase hex MD5 from Encrypt.MD5,
 * and both login and password change compare in that same form. Several methods catch
 * OleDbException and put its text in ErrorMessage instead of throwing. Callers therefore check for
 * an ID of 0, a false result, or ErrorMessage.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Text.RegularExpressions;

namespace dlls.sys
{
	/// <summary>
	/// CUserLocator 的摘要说明。
	/// </summary>
	public class CUserLocator:CDatabase
	{
		public CUserLocator()
		{
			MasterTable="[member]";
		}

		/// <summary>
		/// Turns null into "" and doubles quotes for use inside a quoted SQL literal, so a'b
		/// becomes a''b.
		/// </summary>
		private static string SqlText(string s)
		{
			if(s==null)
				return "";
			return s.Replace("'","''");
		}

		public int Add(string name,string password,string sex,string passwordQuest,string answer,string email)
		{
			// An empty WHERE text, so no clause is added to the insert.
			CSqlStrBuilder sqlBuilder=new CSqlStrBuilder (CDatabase.DBType ,SqlAction.Insert ,MasterTable ,""); 

			sqlBuilder.AddStr ("[name]",name);
			sqlBuilder.AddStr ("[Password]",Encrypt.MD5(password).ToUpper());
			sqlBuilder.AddStr ("[sex]",sex);
			sqlBuilder.AddStr ("[email]",email);
			sqlBuilder.AddStr ("[等级]","初手上路");
			// Uses the string overload, so these numbers are written as quoted text. article_cnt
			// uses the int overload and is written unquoted.
			sqlBuilder.AddStr ("[财产]","100");
			sqlBuilder.AddStr ("[经验]","10");
			sqlBuilder.AddStr ("[魅力]","10");
			sqlBuilder.AddStr ("[face]","images/face/face.gif");
			sqlBuilder.AddStr ("[article_cnt]",0);
			ExecuteNonQuery (sqlBuilder.SqlString); 
			// Returns whatever the inherited GetCurrentIndentity gives after the insert runs.
			return GetCurrentIndentity();
		}

		public CUser GetUserFromID(int iID)
		{
			CUser usr=new CUser(0);
			//创建SQL命令

			try
			{
				string sql="select [name] from "+MasterTable+" where [id]="+iID;
				
				OleDbCommand  cmd=new OleDbCommand (sql,Connect);
				OleDbDataReader reader=cmd.ExecuteReader();
				// Only Name is filled in. The returned CUser keeps ID 0 and OnlineID 0 even when
				// the row exists.
				if(reader.Read())
					usr.Name=reader.GetString(0);
				reader.Close();

			}
			catch(OleDbException se)
			{
				ErrorMessage="数据库操作出错：<br>"+se.Message;
			}

			return usr;
		}
		
		/// <summary>
		/// 取得用户ID取得用户昵称
		/// </summary>
		/// <param name="iID">用户ID</param>
		/// <returns>用户昵称</returns>
		public string GetUserName(int iID)
		{
			string sql="select [name] from "+MasterTable+" where [id]="+iID;
			return (string) ExecuteScalar (sql);
		}

		public CUser GetUserFromLogin(string name,string password)
		{
			CUser usr=new CUser(0);
            // OLE DB matches "?" placeholders by position, not by parameter name. The "@name"
            // label has no effect, but the order of parameters matters.
            string sql = string.Format("select [password],[ID],[name],[class] from {0} where [name]=?", MasterTable);

			OleDbCommand  cmd=new OleDbCommand (sql,Connect);
			cmd.Parameters.Add(new OleDbParameter("@name", name==null ? "" : name));
			
			try
			{
                try
                {
                    // If opening the connection fails, a browser alert is written and the method
                    // carries on to ExecuteReader.
                    OpenConnect();
                }
                catch (OleDbException err)
                {
                    Global.WindowAlert(err.Message);
                }
			    OleDbDataReader rd=cmd.ExecuteReader();
			
                // Only the first row with this name is checked. Its stored hash is trimmed before
                // the comparison, so padding in the column does not matter.
                if(rd.Read() && Encrypt.MD5(password).ToUpper()==rd.GetString(0).Trim())
                {
                    usr.ID=rd.GetInt32(1);
                    usr.Name=rd.GetString(2);
                    usr.Class=rd.GetString(3);
                }
			    rd.Close();
			}
			catch(OleDbException se)
			{
				ErrorMessage=se.Message;
			}
			finally
			{
				// Runs on success and on failure, so the connection is closed either way.
				cmd.Connection.Close();
			}
			return usr;
		}
		
		/// <summary>
		/// 通用方法，获取数据集，用于填充下拉列表框
		/// </summary>
		/// <param name="ds">用于填充的数据集</param>
		/// <param name="tableName">用于填充的数据表名字</param>
		/// <param name="strIDs">ID列表</param>
		public void FillFromIDs(DataSet ds,string tableName,string strIDs)
		{
			// Only digits, commas, whitespace and hyphens pass. "1, 2,3" passes and "1;x" is
			// rejected. An empty or null list skips the rejection.
			if(strIDs!=null && !Regex.IsMatch(strIDs,@"^[\d,\s-]*$"))
			{
				ErrorMessage="ID列表格式不正确";
				return;
			}
			string sql=string.Format ("select * from {0} where ID in ({1})" ,MasterTable ,strIDs);
			OleDbDataAdapter da=new OleDbDataAdapter (sql,Connect);

            try
            {
                da.Fill(ds, tableName);
            }
            catch(OleDbException se)
            {
                ErrorMessage=se.Message;
            }
            finally
            {
                da.Dispose();
                da=null;
            }
		}

		public void IncArticleCnt(int userID)
		{
			// The increment happens inside the database, in one statement, so the current count is
			// not read first.
			string sql=string.Format ("update {0} set [article_cnt] = [article_cnt] + 1 where [id]={1}" ,MasterTable ,userID);
			ExecuteNonQuery (sql);
		}
		/// <summary>
		/// 判断该邮箱是否已经被注册
		/// </summary>
		/// <param name="email">注册时的email</param>
		/// <returns>已经被注册则返回true</returns>
		public bool IsRegistedEmail(string email)
		{
			string sql="select count(*) from "+MasterTable+" where [email]='"+SqlText(email)+"'";
			int count=(int) ExecuteScalar (sql);
			if(count==0)
				return false;
			return true;
		}
		/// <summary>
		///判断该用户名是否已经被注册
		/// </summary>
		/// <param name="name">注册时的用户名</param>
		/// <returns>已经被注册则返回true</returns>
		public bool IsRegistedName(string name)
		{
			string sql="select count(*) from "+MasterTable+" where [name]='"+SqlText(name)+"'";
			int count=(int) ExecuteScalar (sql);
			if(count==0)
				return false;
			return true;
		}
		/// <summary>
		/// 修改密码
		/// </summary>
		/// <param name="usr">用户</param>
		/// <param name="oldPass">旧密码</param>
		/// <param name="newPass">新密码</param>
		/// <returns>是否修改成功</returns>
		public bool ModiPassword(CUser usr,string oldPass,string newPass)
		{
			//查询旧密码是否正确
			string sql=string.Format ("select [password] from {0} where [id]={1}" ,MasterTable ,usr.ID);
			// null means no member has this id.
			object o=ExecuteScalar (sql);
			if(o==null)
			{
				ErrorMessage="该用户不存在";
				return false;
			}
			else if(Encrypt.MD5(oldPass).ToUpper()==(string)o)
			{
				// The new hash is uppercase hex, so it contains no quote characters to escape.
				sql=string.Format ("update {0} set [password] = '{1}' where [id] = {2}" ,MasterTable ,Encrypt.MD5(newPass).ToUpper(),usr.ID);
				int cnt=ExecuteNonQuery (sql);
				// 0 affected rows is reported as a failure.
				if(cnt==0)
				{
					ErrorMessage="修改密码失败";
					return false;
				}
				else
				{
					// Clears any earlier message on success.
					ErrorMessage="";
					return true;
				}
			}
			else
			{
				ErrorMessage="旧密码不符";
				return false;
			}
		}
	}
}
