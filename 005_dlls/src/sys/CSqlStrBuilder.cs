/*
 * Builds the text of one INSERT or UPDATE statement, piece by piece. The caller first sets the
 * action, table and WHERE text, either through a constructor or through Start/StartAll. It then
 * calls the AddStr overloads once for each column and reads SqlString at the end. For Insert,
 * StrField collects comma-separated column names and StrValue collects the matching values. For
 * Update, StrField alone collects "set a=...,b=..." and StrValue is not used. Literal formatting
 * depends on the database type: dates are wrapped in ' for SQL or # for Access, and booleans
 * become 1/0 for SQL.
 */
using System;

namespace dlls.sys
{
	/// <summary>
	/// CSqlStrBuilder 的摘要说明。
	/// </summary>
	public class CSqlStrBuilder
	{
        private SqlAction Action;
        private string StrField;
        private string StrValue;
        private string StrWhereCode;
        private string MainTable;
        /// <summary>
        /// These initializers read the static CDatabase.DBType. The four-argument constructor sets
        /// both fields again from its dbType argument.
        /// </summary>
        private string DateTimeSplit=CDatabase.DBType==DatabaseType.SQL ? "'" : "#";
        private DatabaseType ServiceType=CDatabase.DBType;

        public string SqlString
        {
            get
            {
                string str="";
                
                // Any action other than Insert or Update returns an empty string.
                switch(Action)
                {
                    case SqlAction.Insert:
                        // For example, AddStr("[name]","a") followed by AddStr("[n]",1) gives:
                        // insert into T([name],[n]) values ('a',1). StrWhereCode is ignored for
                        // Insert.
                        str= "insert into " + MainTable + "(" + StrField + ") values (" + StrValue + ")";
                        break;
                    case SqlAction.Update:
                        // For example: update T set a='x',b=2 where id=3. StrField already starts
                        // with "set".
                        str="update " + MainTable + " " + StrField + " " +  GetWhereCode (StrWhereCode);
                        break;
                }
                return str;
            }
        }

        private string GetWhereCode(string strWhere)
        {
            // An empty WHERE text adds no clause, so the statement applies to the whole table.
            if(strWhere=="")
                return "";
            else
                return " where " + strWhere;
        }
        

        public CSqlStrBuilder(DatabaseType dbType,SqlAction sqlAct,string strTable,string strWhere)
        {
            // DatabaseType values other than SQL and Access keep the delimiter set by the field
            // initializer.
            switch(dbType)
            {
                case DatabaseType.SQL:
                    DateTimeSplit="'";
                    break;
                case DatabaseType.Access:
                    DateTimeSplit="#";
                    break;
            }
            ServiceType=dbType;
            Action=sqlAct;
            StrField="";
            StrValue="";
            MainTable=strTable;
            StrWhereCode=strWhere;
        }
 
        /// <summary>
        /// Leaves MainTable unset. Start does not set a table, so StartAll has to be used after
        /// this constructor.
        /// </summary>
        public CSqlStrBuilder()
        {
            StrField="";
            StrValue="";
        }

        public CSqlStrBuilder(string strTable)
        {
            StrField="";
            StrValue="";
            MainTable=strTable;
        }
 
        /// <summary>
        /// Clears the collected fragments so the builder can make another statement on the same
        /// table.
        /// </summary>
        public void Start(SqlAction sqlAct,string strWhere)
        {
            Action=sqlAct;
            StrField="";
            StrValue="";
            StrWhereCode=strWhere;
        }

        public void StartAll(SqlAction sqlAct,string strTable,string strWhere)
        {
            Action=sqlAct;
            StrField="";
            StrValue="";
            MainTable=strTable;
            StrWhereCode=strWhere;
        }

        /// <summary>
        /// Doubles single quotes so the value stays inside its quoted literal. O'Neil becomes
        /// 'O''Neil'. A null strValue throws NullReferenceException here.
        /// </summary>
        public void AddStr(string strField,string strValue)
        {
            //********替换字符串中的单引号为两个单引号**//
            strValue=strValue.Replace ("'","''") ;

            switch(Action)
            {
                case SqlAction.Insert:
                    // An empty StrField marks the first column, so no leading comma is written.
                    if(StrField=="")
                    {
                        StrField=strField;
                        StrValue="'" + strValue + "'";
                    }

                    else
                    {
                        StrField=StrField + "," + strField;
                        StrValue= StrValue + ",'" + strValue +"'";
                    }
                    break;

                case SqlAction.Update:
                    if(StrField=="")
                        StrField="set " + strField +"='" + strValue + "'";
                    else
                        StrField=StrField + "," + strField +"='" + strValue + "'";
                    break;
            }
        }

        //整数控件
        public void AddStr(string strField,int strValue)
        {
            // Integers are written without quotes, as int.ToString gives them.
            switch(Action)
            {
                case SqlAction.Insert:
                    if(StrField=="")
                    {
                        StrField=strField;
                        StrValue=strValue.ToString();
                    }
                    else
                    {
                        StrField=StrField +  "," + strField;
                        StrValue=StrValue + "," + strValue;
                    }
                    break;
                
                case SqlAction.Update:
                    if(StrField=="")
                    {
                        StrField="set " + strField + "=" + strValue;
                    }
                    else
                    {
                        StrField=StrField + "," + strField + "=" + strValue; 
                    }
                    break;                        
            }
        }

        //浮点数控件
        public void AddStr(string strField,double strValue)
        {
            // Doubles are written without quotes, through double.ToString.
            switch(Action)
            {
                case SqlAction.Insert:
                    if(StrField=="")
                    {
                        StrField=strField;
                        StrValue=strValue.ToString();
                    }
                    else
                    {
                        StrField=StrField + "," + strField;
                        StrValue=StrValue+ "," + strValue;
                    }
                    break;
                    
                case SqlAction.Update:
                    if(StrField=="")
                    {
                        StrField="set " + strField +"="+strValue;
                    }
                    else
                    {
                        StrField=StrField + "," + strField +"=" + strValue;
                    }
                    break;
            }
        }

        //日期、时间控件
        public void AddStr(string strField, DateTime dtValue)
        {
            // Formats as yyyy-MM-dd HH:mm:ss and wraps the text in ' for SQL or # for Access.
            string s=DateTimeSplit + dtValue.ToString("yyyy-MM-dd HH:mm:ss") + DateTimeSplit;
            switch(Action)
            {
                case SqlAction.Insert:
                    if(StrField=="")
                    {
                        StrField=strField;
                        StrValue= s;
                    }
                    else
                    {
                        StrField=StrField + "," + strField;
                        StrValue=StrValue + "," + s;
                    }
                    break;
                    
                case SqlAction.Update:
                    if(StrField=="")
                        StrField="set " + strField +"=" + s;
                    else
                        StrField=StrField + "," + strField +"=" + s;
                    break;
            }
        }

        public void AddStr(string strField, bool bValue)
        {
            // SQL gets "1" or "0". Any other type gets bool.ToString, which is "True" or "False".
            string s=ServiceType==DatabaseType.SQL ? (bValue ? "1" : "0") : bValue.ToString();
            switch(Action)
            {
                case SqlAction.Insert:
                    if(StrField=="")
                    {
                        StrField=strField;
                        StrValue= s;
                    }
                    else
                    {
                        StrField=StrField + "," + strField;
                        StrValue=StrValue + "," + s;
                    }
                    break;
                    
                case SqlAction.Update:
                    if(StrField=="")
                        StrField="set " + strField +"=" + s;
                    else
                        StrField=StrField + "," + strField +"=" + s;
                    break;
            }
        }

        /// <summary>
        /// Writes an expression instead of a literal. For example, AddStr("[cnt]","[cnt]","+",1) in
        /// Update mode gives set [cnt]=[cnt]+1. The field and operator text go in as given, without
        /// quoting.
        /// </summary>
        public void AddStr( string strField, string strOperatorField, string strOperator, int intValue)
        {
            string strResult=strOperatorField + strOperator + intValue.ToString();
            switch(Action)
            {
                case SqlAction.Insert:
                    if(StrField=="")
                    {
                        StrField=strField;
                        StrValue= strResult;
                    }
                    else
                    {
                        StrField=StrField + "," + strField;
                        StrValue=StrValue + "," + strResult;
                    }
                    break;
                    
                case SqlAction.Update:
                    if(StrField=="")
                        StrField="set " + strField +"=" + strResult;
                    else
                        StrField=StrField + "," + strField +"=" + strResult;
                    break;
            }
        }
    }
}
