namespace AlnoLix.Tree
{
	using System;
	using System.IO;
	using System.Security.Cryptography;
	using System.Text;

	using AlnoLix.Tools.Configuration;

	/// <summary>
	/// Holds repository connection settings and converts them to and from an encrypted string.
	/// </summary>
	internal class ConnectionHelper
	{
		private const string HEADER = "CONNECTIONHELPER-0001";

		private static RijndaelManaged RIJNDAELMANAGED = new RijndaelManaged();

		// Strictly for Rijndael = 16 bytes
		// 128 bits = 16 bytes (8 bits per byte)
		private static byte[] m_bytKey = new byte[] {0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00};
		
		// Strictly for Rijndael = 16 bytes
		// 128 bits = 16 bytes (8 bits per byte)
		private static byte[] m_bytIV = new byte[] {0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00};


		private string m_ConnString = string.Empty;
		private string m_RepoName = string.Empty;
		private AlnoLix.Tools.Configuration.DatabaseProviderType m_ProviderType;
    private bool m_UseConnString;

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="ConnectionHelper"/> class.
    /// </summary>
    public ConnectionHelper()
    {}
    #endregion


		#region Properties
		
    /// <summary>
    /// Gets or sets the connection string.
    /// </summary>
    /// <value>The connection string.</value>
    public string ConnectionString
		{
			get
			{
				return m_ConnString;
			}
			set
			{
				m_ConnString = value;
				
			}
		}
		/// <summary>
		/// Gets or sets the repository.
		/// </summary>
		/// <value>The repository.</value>
		public string Repository
		{
			get
			{
				return m_RepoName;
			}
			set
			{
				m_RepoName = value;
				
			}
		}

    /// <summary>
    /// Gets or sets the type of the database.
    /// </summary>
    /// <value>The type of the database.</value>
		public AlnoLix.Tools.Configuration.DatabaseProviderType DatabaseType
		{
			get
			{
				return m_ProviderType;
			}
			set
			{
				m_ProviderType = value;
				
			}
		}

    /// <summary>
    /// Gets or sets a value indicating whether [use connection string].
    /// </summary>
    /// <value><c>true</c> if [use connection string]; otherwise, <c>false</c>.</value>
    public bool UseConnectionString
    {
      get
      {
        return m_UseConnString;
      } 
      set
      {
        m_UseConnString = value;
      } 
    }

    #endregion

		/// <summary>Encrypt string with DWCore header</summary>
		/// <returns>Encrypted string using Rijndael algorithm (AES)</returns>
		public string Encrypt()
		{

			string encrypted = string.Empty;
			using(MemoryStream msPlain = new MemoryStream())
			{
				using (BinaryWriter bwPlain = new BinaryWriter(msPlain))
				{			
					// Write the length of the header info then the header so we can verify it exists
					bwPlain.Write((UInt16) (HEADER.Length * 2));
					bwPlain.Write(Encoding.Unicode.GetBytes(HEADER));

          if (m_UseConnString)
          {
            bwPlain.Write((UInt16) 1);

            // Save the provider type as a simple char.
            bwPlain.Write((UInt16) m_ProviderType);

            bwPlain.Write((UInt16) (m_ConnString.Length * 2)); // Length of connection string
            bwPlain.Write(Encoding.Unicode.GetBytes(m_ConnString));
          }
          else
          {
            bwPlain.Write((UInt16) 0);
            bwPlain.Write((UInt16) (m_RepoName.Length * 2));
            bwPlain.Write(Encoding.Unicode.GetBytes(m_RepoName));
          }
					bwPlain.Flush();
					bwPlain.Close();
				} // using BinaryWriter

				// Take the output of the memery stream and we're done
				byte[] bOutputArray = msPlain.ToArray();
				msPlain.Close(); // We have this in a byte array

				// Code the unicode string into a byte array and then into a standard string
				using (MemoryStream msOutputStream = new MemoryStream())
				{
					// Initialize output stream to receive the Base64 RijndaelManaged transform of the bytes
          using (ToBase64Transform base64Transform = new ToBase64Transform())
          {
            using (CryptoStream b64OutputStream = new CryptoStream(msOutputStream, base64Transform, CryptoStreamMode.Write))
					  {
						  using (ICryptoTransform rjOutputTransform = RIJNDAELMANAGED.CreateEncryptor(m_bytKey, m_bytIV))
						  {
							  // Initialize output stream to received the encrypted bytes from the Unicode bytes
							  using (CryptoStream rjOutputStream = new CryptoStream(b64OutputStream, rjOutputTransform, CryptoStreamMode.Write))
							  {
								  // Write the unicode encoded with the header to the encrypted memory stream 
								  // so we can read it when it is converted to a string
								  rjOutputStream.Write(bOutputArray, 0, bOutputArray.Length);
                  rjOutputStream.Close();
							  } // CryptoStream rjOutputStream
						  } // ICryptoTransform rjOutputTransform

              b64OutputStream.Close();
            } // CryptoStream b64OutputStream

            base64Transform.Clear();
          } // ToBase64Transform base64Transform
          
          // Save the encrypted string to a member variable so we can pick it up outside of the using.
				encrypted = HEADER + Encoding.UTF8.GetString(msOutputStream.ToArray()) ;
				
					msOutputStream.Close();
				} // MemoryStream msOutputStream
			} // MemoryStream msPlain

			return encrypted;
		}

		/// <summary>Convert the encrypted string back to a plain text string.</summary>
		/// <returns>Decrypted string after validating that the unicode header appears in string.</returns>
		/// <param name="coded">Encrypted string which should contain unicode header</param>
		internal bool Decrypt(string coded)
		{
			bool bHeaderConfirmed = false;
			try
			{
				if (coded.StartsWith(HEADER))
				{
					// Parse encrypted string without header, it should be only base64 characters
					string trimmed = coded.Substring(HEADER.Length);
					byte[] bOutputArray = new byte[0];

					// Decode base64 string into a byte array
					using (MemoryStream msOutputStream = new MemoryStream(Encoding.UTF8.GetBytes(trimmed)))
					{
						// Create Rijndael output stream so we can decrypt the output and convert to bytes
            using (FromBase64Transform b64Transform = new FromBase64Transform())
            {
              using (CryptoStream b64OutputStream = new CryptoStream(msOutputStream, b64Transform, CryptoStreamMode.Read))
						  {
							  // Now confirm the specific Rijndael algorithm
							  using (ICryptoTransform rjOutputTransform = RIJNDAELMANAGED.CreateDecryptor(m_bytKey, m_bytIV))
							  {
								  // Now output a new crypto stream to read decrypted data
								  using (CryptoStream cryptoStreamData = new CryptoStream(b64OutputStream, rjOutputTransform, CryptoStreamMode.Read))
								  {
								
									  // Output the decrypted bytes and convert to a byte array
									  using (BinaryReader bReader = new BinaryReader(cryptoStreamData))
									  {
										  // Read decrypted stream to a byte array. We output the DWbyte format into an 
										  // Unicode encoded byte array
										  bOutputArray = bReader.ReadBytes((int) msOutputStream.Length);
										  bReader.Close();
									  } // BinaryReader breader
								    cryptoStreamData.Close();
                  } // cryptoStreamData
							  } // rjOutputTransform
                b64OutputStream.Close();
              } // b64OutputStream
              b64Transform.Clear();
            } // b64Transform
            msOutputStream.Close();
					} // MemoryStream msOutputStream
	
					// Read Unicode encoded array into a memory stream so we can convert to string
					using(MemoryStream decryptedDatamsStream = new MemoryStream(bOutputArray))
					{
						// Start at the beginning
						using (BinaryReader brData = new BinaryReader(decryptedDatamsStream))
						{
							// Read header length bytes and confirm length
							UInt16 headerLen = brData.ReadUInt16();
							string confirmHeader = System.Text.Encoding.Unicode.GetString(brData.ReadBytes(headerLen));
				
							// is this our expected header?
							if (confirmHeader == HEADER)
							{								
								// Check flag
								UInt16 aFlag = brData.ReadUInt16();
                m_UseConnString = aFlag == 1;
                bHeaderConfirmed = true;
              
                if (m_UseConnString)
                {
                  // Provider type
                  UInt16 databaseProvider = brData.ReadUInt16();
                  m_ProviderType = (AlnoLix.Tools.Configuration.DatabaseProviderType) databaseProvider;

                  // Conection string.
                  headerLen = brData.ReadUInt16();
                  m_ConnString = System.Text.Encoding.Unicode.GetString(brData.ReadBytes(headerLen));
                }
                else
                {
                  // Repository
                  headerLen = brData.ReadUInt16();
                  m_RepoName = System.Text.Encoding.Unicode.GetString(brData.ReadBytes(headerLen));
                }
							} // if we have the correct header
							brData.Close();
						} // BinaryReader brData
						decryptedDatamsStream.Close();

					} // MemoryStream decryptedDatamsStream

				} // if starts with our expected header
			}
			catch (Exception)
			{}

			return bHeaderConfirmed;
		} // Decrypt function
	} // class
}
