using System;
using System.Data;
using System.Text;
using System.Data.OleDb;

namespace dlls.sys
{
	/// <summary>
	/// dataread 的摘要说明。
	/// </summary>
	public class dataread
	{

		[ThreadStatic]
		public static string ErrorMsg;


		private static string strconn=SysMemory.SysConnStr;	//连接数据库字符串


		//以下变量供数据集使用
		private string _sql=null;		//数据集Sql字符串
		private string _table=null;		//数据集中的数据集合名称(表名）
		private DataSet _theset;//用于输出的数据集
		private OleDbCommand _objcomm;		//创建OLEDB的对象
		private OleDbDataAdapter _objadapter;//连接对象集
		private OleDbConnection _objconn;

		//以下变量供数据读取器使用
		private OleDbDataReader _objreader;	//用于输出的数据读取器

		//以下变量供数据插入时专用
		private StringBuilder sb1;
		private StringBuilder sb2;

		/// <summary>
		/// 创建数据集对象
		/// </summary>
		public dataread()
		{
			_theset=new DataSet();
			_objconn=new OleDbConnection(strconn);
		}

		/// <summary>
		/// 以数据读取器为默认
		/// </summary>
		public dataread(bool IsReader)
		{
		}

		/// <summary>
		/// 创建OLEDB的对象
		/// </summary>
		public OleDbCommand objComm
		{
			set{_objcomm=value;}
			get{return _objcomm;}
		}

		/// <summary>
		/// 设置和返回连接对象集
		/// </summary>
		public OleDbDataAdapter objAdapter
		{
			set{_objadapter=value;}
			get{return _objadapter;}
		}

		/// <summary>
		/// 用于输出的数据集
		/// </summary>
		public DataSet objDataSet
		{
			set{_theset=value;}
			get{return _theset;}
		}

		/// <summary>
		/// 数据集Sql字符串  系统会自动创建数据集合连接对象
		/// </summary>
		public string SqlString
		{
			set
			{
				_sql=value;
				_objadapter=new OleDbDataAdapter (_sql,_objconn);
			}
			get{return _sql;}
		}

		/// <summary>
		/// 数据集中的数据集合名称(表名）
		/// </summary>
		public string SqlTable
		{
			set{_table=value;}
			get{return _table;}
		}

		/// <summary>
		/// 用于输出的数据读取器（只读游标）
		/// </summary>
		public OleDbDataReader Reader
		{
			set{_objreader=value;}
			get{return _objreader;}
		}

		/// <summary>
		/// 对应于数据读取器（只读游标）的创建OLEDB的对象
		/// </summary>
		public OleDbCommand  ReaderCommand
		{
			set{_objcomm=value;}
			get{return _objcomm;}
		}

		/// <summary>
		/// 用于输出的数据读取器（只读游标）
		/// </summary>
		public string ReaderSqlString
		{
			set{_sql=value;}
			get{return _sql;}
		}

		/// <summary>
		/// 新建设数据集的操作 
		/// </summary>
		public void NewDataSet ()
		{
			_theset=new DataSet ();
		}

		/// <summary>
		/// 数据集Sql操作
		/// </summary>
		/// <returns></returns>
		public bool FillDataSet ()
		{
			try
			{
				//连接数据库
				_objadapter.MissingSchemaAction=MissingSchemaAction.AddWithKey;
				_objconn.Open ();			
			}
			catch(Exception ex)
			{
				ErrorMsg=ex.Message;
				return false;
			}
			try
			{
				//建立连接表格集合
				_objadapter.Fill (_theset,_table);
				_objconn.Close ();
			}
			catch(Exception ex)
			{	
				_objconn.Close ();
				ErrorMsg=ex.Message;
				return false;
			}
			return true;
		}
		
		/// <summary>
		/// 数据读取器（只读游标）Sql操作
		/// </summary>
		/// <returns></returns>
		public bool ReaderOpen()
		{
			//创建 OLEDB 的对象
			_objcomm=new OleDbCommand (_sql,_objconn);
			//执行读取
			if(_objcomm.Connection.State ==ConnectionState.Closed )
				_objcomm.Connection.Open ();

			try
			{
				_objreader =_objcomm.ExecuteReader ();
			}
			catch(System.Exception ex)
			{	
				ErrorMsg=ex.Message;
				_objconn.Close ();
                return false;
			}
			return true;
		}

		/// <summary>
		/// 数据读取器(只读游标)关闭。释放资源
		/// </summary>
		public void ReaderClose ()
		{
			if(!_objreader.IsClosed)_objreader.Close ();
			_objconn.Close ();		
		}

		/// <summary>
		/// 插入控制，开始
		/// </summary>
		public void InsertBegin ()
		{
			sb1=new StringBuilder();
			sb2=new StringBuilder();
		}

		/// <summary>
		/// 插入控制，设置的字符串数据
		/// </summary>
		/// <param name="Clum">要变换的列名</param>
		/// <param name="Value">对应的列变换内容</param>
		/// <param name="isString">如果是字符数据类型，请为true,否则为false</param>
		public void InsertSetStr (string Clum,string Value,bool isString)
		{
			sb1.Append(Clum);
			sb1.Append(",");
			if(isString)
			{
				sb2.Append("'");
				sb2.Append(Value.Replace("'","''"));
				sb2.Append("'");
			}
			else
				sb2.Append(Value);
			sb2.Append(",");
		}

		/// <summary>
		/// 插入控制，结束
		/// </summary>
		public void InsertEnd ()
		{
			sb1.Remove(sb1.Length-1,1);
			sb2.Remove(sb2.Length-1,1);
		}

		/// <summary>
		/// 插入控制，得到SQL控制字符串
		/// </summary>
		/// <param name="ClumORValue">true时返回列名SQL字符串，false时返回值SQL字符串</param>
		/// <returns>返回SQL字符串</returns>
		public string InsertGetSqlString (bool ClumORValue)
		{
			if(ClumORValue)return sb1.ToString ();else return sb2.ToString ();
		}

		/// <summary>
		/// 插入控制，直接运行
		/// </summary>
		/// <returns>返回插入成功或失败，成功为true,失败为false</returns>
		public bool InsertRunNow ()
		{
			string StrSql="INSERT INTO "+_table+" ("+sb1.ToString ()+") VALUES ("+sb2.ToString ()+")";
			return RunNow(StrSql); 
		}

		/// <summary>
		/// SQL运行函数 自动创建关闭连接对象,推荐一般情况能用就用
		/// </summary>
		public static bool RunNow (string RunSqlString)
		{
			OleDbConnection conn=new OleDbConnection (strconn);
			try
			{
				conn.Open ();
				OleDbCommand comm = new OleDbCommand (RunSqlString,conn);
				comm.ExecuteNonQuery ();
				
				conn.Close ();
				comm.Dispose ();
			}
			catch(Exception ex)
			{
				conn.Close ();
				ErrorMsg=ex.Message;
				return false;
			}
			return true;
		}

	

		/// <summary>
		/// 释放所有资源 数据集中使用
		/// </summary>
		public void Disponse ()
		{
			_theset.Dispose ();
			_sql=null;
			_table=null;
			_objadapter.Dispose ();		
		}
	}
}
