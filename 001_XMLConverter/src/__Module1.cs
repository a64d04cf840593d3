/*------------------------------
8.0.0.0
------------------------------*/

using System;

public partial class ᙵ
{
	// Hidden-string fields, declared empty: their text is not decoded here.
	public static string aej = "", ael = "", aen = "", aep = "", aer = "", aet = "", aev = "", aex = "", aez = "", afb = "";
	public static string afc = "", afe = "", afg = "", afi = "", afk = "", afm = "", afo = "", afq = "", afs = "", afu = "";
	public static string afw = "", afy = "", aga = "", agc = "", agd = "", agf = "", agh = "", agj = "", agl = "", agn = "";
	public static string agp = "", agu = "", agw = "", agy = "", agz = "", ahb = "", ahd = "", ahf = "", ahg = "", vo = "";
	public static string យᙅ = "", រᙅ = "", ឞᙅ = "", ហᙅ = "", អᙅ = "", ឤᙅ = "", ឦᙅ = "", ឨᙅ = "", ឪᙅ = "", ឬᙅ = "";
	public static string ឮᙅ = "", ឰᙅ = "", ឲᙅ = "", ᠠᙅ = "", ᠢᙅ = "", ᠤᙅ = "", ᠦᙅ = "", ᠨᙅ = "", ᠪᙅ = "", ᠬᙅ = "";
	public static string ᠮᙅ = "", ᠰᙅ = "", ᠲᙅ = "", ᠾᙅ = "", ᡀᙅ = "", ᡂᙅ = "", ᡄᙅ = "", ᡆᙅ = "", ᡈᙅ = "", ᡊᙅ = "";
	public static string ᡎᙅ = "", ᡒᙅ = "", ᡔᙅ = "", ᡖᙅ = "", ᡘᙅ = "", ᡙᙅ = "", ᡚᙅ = "", ᡞᙅ = "", ᡠᙅ = "", ᢂᙃ = "";
	public static string ᢄᙃ = "";
	/// <summary>
	/// Shared by every Decrypt call. Decrypt clears Text and resets Index before its loop, then
	/// stores the derivation object, cipher and stream here, so the last call's objects stay in
	/// this field afterward.
	/// </summary>
	private static CryptoState ajj;

        /// <summary>
        /// Passes the input straight to Decrypt, so it also returns an empty string whenever
        /// decryption fails.
        /// </summary>
        public static string DecryptText(string a)
        {
            string b = String.Empty;
			b = Decrypt(a);
				
			return b;
        }
        
        /// <summary>
        /// Returns 2 for even and 1 for odd by comparing the half with its rounded value. For 4,
        /// 2.0 equals Round(2.0) and the result is 2. For 5, 2.5 differs from Round(2.5), which is
        /// 2 under banker's rounding, and the result is 1.
        /// </summary>
        public static int ParityFactor(int a)
        {
			int b = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(Microsoft.VisualBasic.Interaction.IIf(a / 2d == checked((int) Math.Round(a / 2d)), 2, 1));
			return b;
		}
        public static string KeyPart1()
        {
			string a = "31 ";
			return a;
		}
        public static string KeyPart2()
        {
			string a = "32 ";
			return a;
		}
        public static string KeyPart3()
        {
			string a = "33 ";
			return a;
		}
        /// <summary>
        /// Joins the three parts, and each part ends in a space, so the result ends in a space that
        /// Decrypt trims before it splits the text into hex tokens.
        /// </summary>
        public static string BuildKey()
        {
			string a;
			string b = "";
            b += KeyPart1();
            b += KeyPart2();
            b += KeyPart3();
			a = b;
			return a;
		}
        public static string Decrypt(string a)
        {
            string b;
            string c;
            int d;
            string e = "";
            string[] f;
            byte[] g;
            byte[] i;
            System.IO.MemoryStream j;
            byte[] k;
            Exception m;
            try
            {
                c = "3916B4842F559675";
                c = ShiftReverse(c);
                ajj.Text = "";
                // Trimming drops BuildKey's trailing space; without it Split would return an empty
                // final token.
                string v = Microsoft.VisualBasic.Strings.Trim(BuildKey());
                char[] n = new char[1];
                n[0] = ' ';
                f  = v.Split(n);
				
				checked
				{
					int bw = 0;
					int br = f.GetUpperBound(0);
					ajj.Index = bw;
					while (ajj.Index <= br)
					{
						// Each token is read as hexadecimal. Codes above 255 go through ChrW, and
						// the rest go through Chr, which maps 128 to 255 through the system ANSI
						// code page.
						if (Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger("&H" + f[ajj.Index]) > 255)
						{
							ajj.Text = ajj.Text + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Strings.ChrW(Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger("&H" + f[ajj.Index])));
						}
                        else
                        {
                            ajj.Text = ajj.Text + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Strings.Chr(Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger("&H" + f[ajj.Index])));
                        }
						ajj.Index++;
					}

				}

				e = ajj.Text;
				// The byte count is half the hex string's length. For 16 characters, Round(8 - 1)
				// + 1 gives 8. Any pair that is not valid hex makes ToByte throw into the catch.
				k = new byte[checked((int) (Math.Round(c.Length / 2d - 1d) + 1))];
				int by = 0;
				int p = checked((k.Length) - 1);
				d = by;
				for (; d <= p; d = checked(d + 1))
				{
					k[d] = Convert.ToByte(c.Substring(checked(d * 2), 2), 16);
				}
				// Input that is not valid Base64, null included, throws here and ends in an empty
				// result.
				g = Convert.FromBase64String(a);
				ajj.DeriveBytes = new System.Security.Cryptography.PasswordDeriveBytes(e, k);
				j = new System.IO.MemoryStream();
				ajj.TripleDes = System.Security.Cryptography.TripleDES.Create();
				// Key and IV come from successive GetBytes calls on one PasswordDeriveBytes: the
				// first 16 bytes become the key and the next 8 the IV. Swapping or repeating these
				// calls changes both values.
				ajj.TripleDes.Key = ajj.DeriveBytes.GetBytes(16);
				ajj.TripleDes.IV = ajj.DeriveBytes.GetBytes(8);
				ajj.CryptStream = new System.Security.Cryptography.CryptoStream(j, ajj.TripleDes.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Write);
				ajj.CryptStream.Write(g, 0, g.Length);
				// Closing flushes the final block and removes padding, which is where a wrong key
				// or corrupt input typically throws. ToArray still works on the closed
				// MemoryStream.
				ajj.CryptStream.Close();
				i = j.ToArray();
				// The plaintext bytes are read as UTF-16 little-endian.
				b = System.Text.Encoding.Unicode.GetString(i);
			}
            catch (Exception ch)
            {
                Microsoft.VisualBasic.CompilerServices.ProjectData.SetProjectError(ch);
                m = ch;

				// Any failure gives an empty string, so callers cannot tell it apart from an empty
				// plaintext.
				b = string.Empty;

                Microsoft.VisualBasic.CompilerServices.ProjectData.ClearProjectError();
            }


            return b;
		}
        /// <summary>
        /// Reverses the string and lowers each character code by one. For example, "bc" reverses to
        /// "cb" and becomes "ba". An empty string returns empty.
        /// </summary>
        public static string ShiftReverse(string s)
        {
			string a;
			checked
			{
				int b;
				string c = string.Empty;
				int i = 1;
				int d = s.Length;
				b = i;
				for (; b <= d; b = b + 1)
				{
					c = c + Microsoft.VisualBasic.CompilerServices.Conversions.ToString(Microsoft.VisualBasic.Strings.ChrW(Microsoft.VisualBasic.Strings.AscW(Microsoft.VisualBasic.Strings.Mid(Microsoft.VisualBasic.Strings.StrReverse(s), (b), 1))-1));
				}
				a = c;
			}
			return a;
		}
		/// <summary>
		/// Each constructor resets every field to its default, then sets the one field it takes.
		/// </summary>
		public struct CryptoState
		{
			public System.Security.Cryptography.CryptoStream CryptStream;
			public System.Security.Cryptography.TripleDES TripleDes;
			public System.Security.Cryptography.PasswordDeriveBytes DeriveBytes;
			public System.IO.StreamReader Reader;
			public string Text;
			public int Index;

			public CryptoState(int a)
			{
				this = default(ᙵ.CryptoState);
				this.Index = a;
			}
			public CryptoState(string a)
			{
				this = default(ᙵ.CryptoState);
				this.Text = a;
			}
		}

}
