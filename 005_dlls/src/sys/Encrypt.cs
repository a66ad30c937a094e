/*
 * Hashes a string with MD5 after encoding it in Encoding.Default, the machine's default code page,
 * so the same text can hash differently on machines with different code pages. Returns 32
 * lowercase hex characters. CUserLocator uppercases the result before storing or comparing it.
 */
using System.Text;
using System.Security.Cryptography;

namespace dlls.sys
{
	/// <summary>
	/// Encrypt 的摘要说明。
	/// </summary>
	public class Encrypt
	{
		public Encrypt()
		{}
		
		public static string MD5(string str)
		{
			MD5 m_ClassMd5 = new MD5CryptoServiceProvider();
			byte[] byteStr = m_ClassMd5.ComputeHash(System.Text.Encoding.Default.GetBytes(str));

				string result = "";
				for (int i = 0; i < byteStr.Length; i++)
				{
					// x2 pads each byte to two digits, so byte 10 becomes "0a".
					result+=string.Format("{0:x2}",byteStr[i]);
				}
			return result;
		}
	}
}
