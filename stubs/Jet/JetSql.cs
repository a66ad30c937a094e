// Stand-in for the Jet OLE DB provider (System.Data.OleDb) over SQLite.
// Jet's part of the SQL, rewritten for SQLite outside 'string literals' and [names]:
// SELECT TOP n -> LIMIT n at the end; True/Yes -> -1, False/No -> 0; #date# -> 'yyyy-MM-dd
// HH:mm:ss'; Now() -> the local time; @@identity -> the connection's last AutoNumber; @name markers -> ? (all bound
// by position); + between two operands neither of which is a number -> || (text).
using System;
using System.Collections.Generic;
using System.Globalization;

internal static class JetSql
{
    private const string DateFormat = "yyyy-MM-dd HH:mm:ss";

    public static string Rewrite(string sql, int identity)
    {
        List<string> tokens = Split(sql);
        List<int> words = new List<int>();
        for (int i = 0; i < tokens.Count; i++)
            if (!char.IsWhiteSpace(tokens[i][0]))
                words.Add(i);

        string limit = null;
        bool selectSeen = false;
        for (int k = 0; k < words.Count; k++)
        {
            string token = tokens[words[k]];
            if (token.Length == 0)
                continue;
            string upper = token.ToUpperInvariant();
            // Only the first SELECT's TOP is rewritten. A TOP in a later SELECT, such as a
            // subquery, is left as it is; SQLite rejects it, while Jet accepts it.
            if (upper == "SELECT" && !selectSeen)
            {
                selectSeen = true;
                int m = k + 1;
                if (m < words.Count && (Upper(tokens[words[m]]) == "DISTINCT" || Upper(tokens[words[m]]) == "ALL"))
                    m++;
                if (m + 1 < words.Count && Upper(tokens[words[m]]) == "TOP" && IsNumber(tokens[words[m + 1]]))
                {
                    limit = tokens[words[m + 1]];
                    tokens[words[m]] = "";
                    tokens[words[m + 1]] = "";
                }
            }
            else if (upper == "TRUE" || upper == "YES")
                tokens[words[k]] = "-1";
            else if (upper == "FALSE" || upper == "NO")
                tokens[words[k]] = "0";
            else if (upper == "NOW" && k + 2 < words.Count && tokens[words[k + 1]] == "(" && tokens[words[k + 2]] == ")")
            {
                tokens[words[k]] = "datetime('now','localtime')";
                tokens[words[k + 1]] = tokens[words[k + 2]] = "";
            }
            else if (upper == "@@IDENTITY")
                tokens[words[k]] = identity.ToString(CultureInfo.InvariantCulture);
            else if (token[0] == '@')
                tokens[words[k]] = "?";
            else if (token == "+")
            {
                string before = k > 0 ? tokens[words[k - 1]] : "";
                string after = k + 1 < words.Count ? tokens[words[k + 1]] : "";
                // A number is recognized only by its first digit, so two numeric columns or
                // parameters joined by + are concatenated as text here, unlike Jet, which adds
                // them.
                if (!IsNumber(before) && !IsNumber(after))
                    tokens[words[k]] = "||";
            }
        }

        if (limit != null)
        {
            int last = words[words.Count - 1];
            if (tokens[last] == ";")
                tokens.Insert(last, " LIMIT " + limit);
            else
                tokens.Add(" LIMIT " + limit);
        }
        return string.Concat(tokens);
    }

    public static bool IsInsert(string sql)
    {
        return sql.TrimStart().StartsWith("insert", StringComparison.OrdinalIgnoreCase);
    }

    // Jet stores True as -1; dates go in as text in the form SQLite's datetime() uses.
    public static object ToSqlite(object value)
    {
        if (value == null)
            return DBNull.Value;
        if (value is bool)
            return (bool)value ? -1L : 0L;
        if (value is DateTime)
            return ((DateTime)value).ToString(DateFormat, CultureInfo.InvariantCulture);
        return value;
    }

    private static string Upper(string token)
    {
        return token.ToUpperInvariant();
    }

    private static bool IsNumber(string token)
    {
        return token.Length > 0 && char.IsDigit(token[0]);
    }

    // Tokens: runs of white space, 'strings', [names], "names", #dates# (already turned into
    // strings), words, numbers, @names, @@identity, and single characters.
    private static List<string> Split(string sql)
    {
        List<string> tokens = new List<string>();
        int i = 0;
        while (i < sql.Length)
        {
            char c = sql[i];
            int end = i + 1;
            if (char.IsWhiteSpace(c))
            {
                while (end < sql.Length && char.IsWhiteSpace(sql[end]))
                    end++;
            }
            else if (c == '\'')
            {
                while (end < sql.Length && (sql[end] != '\'' || (end + 1 < sql.Length && sql[end + 1] == '\'')))
                    end += sql[end] == '\'' ? 2 : 1;
                end = Math.Min(end + 1, sql.Length);
            }
            else if (c == '[' || c == '"')
            {
                char close = c == '[' ? ']' : '"';
                end = sql.IndexOf(close, i + 1);
                end = end < 0 ? sql.Length : end + 1;
            }
            else if (c == '#' && sql.IndexOf('#', i + 1) > 0)
            {
                end = sql.IndexOf('#', i + 1) + 1;
                DateTime date;
                if (DateTime.TryParse(sql.Substring(i + 1, end - i - 2), CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
                {
                    tokens.Add("'" + date.ToString(DateFormat, CultureInfo.InvariantCulture) + "'");
                    i = end;
                    continue;
                }
                end = i + 1;
            }
            else if (char.IsLetterOrDigit(c) || c == '_' || c == '@')
            {
                while (end < sql.Length && (char.IsLetterOrDigit(sql[end]) || sql[end] == '_' || sql[end] == '@' || (char.IsDigit(c) && sql[end] == '.')))
                    end++;
            }
            tokens.Add(sql.Substring(i, end - i));
            i = end;
        }
        return tokens;
    }
}
