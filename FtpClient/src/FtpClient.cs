using System;
using System.Runtime.InteropServices;
public class FtpClient
{
	private string server;
	private string username;
	private string password;
	private int port;

	private IntPtr hInternet; 
	private IntPtr hConnection;

	[DllImport("wininet.dll", CharSet = CharSet.Ansi)]
	protected extern static IntPtr InternetOpen(string agentString, uint
		    openType, string proxyName, string proxyBypass, uint flags);
	[DllImport("wininet.dll", CharSet = CharSet.Ansi)]
	protected extern static IntPtr InternetConnect(IntPtr hInternet, 
			string aServer, int aPort, string aUsername, 
			string aPassword, uint aService, uint flags, IntPtr context);
	[DllImport("wininet.dll", CharSet = CharSet.Ansi)]
	protected extern static bool FtpPutFile(IntPtr hConnection, 
			string localFile, string remoteFile, uint flags, 
			IntPtr context); 
	[DllImport("wininet.dll", CharSet = CharSet.Auto)]
	public extern static bool FtpGetFile(IntPtr ulSession, 
		string strRemoteFile, string strLocalFile, bool bolFailIfExist,  
		    uint ulFlags, uint ulInetFals, uint ulContext);
	[DllImport("wininet.dll", CharSet = CharSet.Auto)]
	public extern static IntPtr FtpFindFirstFile(IntPtr ulSession, 
		string strPath, [Out,In]FileData dirData, uint ulFlags,
		IntPtr ulContext);
	[DllImport("wininet.dll", CharSet = CharSet.Ansi)]
	public extern static bool InternetFindNextFile(IntPtr ulFindFirst, [Out,In]FileData dirData);
	[DllImport("wininet.dll", CharSet = CharSet.Auto)]
	public extern static bool FtpGetCurrentDirectory(IntPtr ulSession, System.Text.StringBuilder strPath, ref uint ulBuffLength);
	[DllImport("wininet.dll", CharSet = CharSet.Ansi)]
	protected extern static bool InternetCloseHandle(IntPtr aHandle);

	 FileData myFileData = new FileData(); 


	// construct an FtpClient object with a given username and password
	public FtpClient(string aServer, string aUsername, string aPassword,
		int aPort)
	{
		server = aServer;
		username = aUsername;
		password = aPassword;
		port = aPort;
		hInternet = IntPtr.Zero;
		hConnection = IntPtr.Zero;

	}
	// short cut..
	public  FtpClient(string aServer) 
		: this(aServer, "anonymous", "guest@ftp.example", 21)
	{
	}
	// Server to which are connected
	public  string Server
	{
		get { return server; }
	}
	// Username used to connect
	public string Username
	{
		get { return username; }
	}
	// Password used to connect
	public string Password
	{
		get { return password; }
	}
	// port on server
	public int Port
	{
		get { return port; }
	}
	// method that puts a single file
	public virtual void PutFile(string localFile, string remoteFile)
	{
		try
		{
			Connected = true;
			PutFileImpl(localFile, remoteFile);
		}
		finally
		{
			Connected = false;
		}
	}
	// short cut..
	public virtual void PutFile(string localFile)
	{
		PutMultipleFiles(localFile);
	}

	// method to retrieve a single file
	public virtual void GetFile(string localFile, string RemoteFile)
	{
		try
		{
			Connected = true;
			GetFileImpl(localFile, RemoteFile);
		}
		finally
		{
			Connected = false;
		}
	}
	/// <summary>
	/// method that puts one or more files
	/// </summary>
	/// <param name="localFiles">array of filenames. each is full path to a local file</param>
	public virtual void PutMultipleFiles(params string[] localFiles)
	{
		try
		{
			Connected = true; 
			foreach(string localFile in localFiles)
			{
				System.IO.FileInfo fileInfo = 
					new System.IO.FileInfo(localFile);
				PutFileImpl(localFile, fileInfo.Name);
			}
		}
		finally
		{
			Connected = false;
		}
	}
	public virtual void GetMultipleFiles(params string[] localFiles)
	{
		try
		{
			Connected = true; 
			
		
			foreach(string localFile in localFiles)
			{
				System.IO.FileInfo fileInfo = 
					new System.IO.FileInfo(localFile);
				GetFileImpl(localFile, fileInfo.Name);
			}
		}
		finally
		{
			Connected = false;
		}
	}
	
		
	//
	// Implementation section.  Protected virtual internal members 
	//
	//

	// Need an agent string for the call to InternetOpen
	protected virtual string AgentString
	{
		get { return "SimpleFtp.FtpClient class"; }
	}
	/// <summary>
	/// property that is true in a given instance of class when connected
	/// to a server. Might not hold in a derived class that overloads this
	/// </summary>
	protected virtual bool Connected
	{
		get
		{
			return Connection != IntPtr.Zero;
		}
		set
		{
			if (value == true)
			{
				// build a WinInet session handle..
				this.hInternet = 
					InternetOpen(AgentString, 1, null, null, 0);
				if (this.hInternet == IntPtr.Zero)
				{
					HandleWinInetError("Failed to initialize WinInet library");
				}
				// Connect 
				this.hConnection = InternetConnect(this.hInternet, 
					this.server, this.port, 
					this.username, this.password, 
					1, /* denotes ftp */
					0, /* use default flags */
					IntPtr.Zero);

				if (this.hConnection == IntPtr.Zero)
				{
					HandleWinInetError("Failed to connect to " 
						+ this.server);
				}
			}
			else
			{
				// close sockets if we have some
				if (this.hConnection != IntPtr.Zero)
					InternetCloseHandle(this.hConnection);
				// Close wininet library handle if we have it 
				if (this.hInternet != IntPtr.Zero)
					InternetCloseHandle(this.hInternet);

				// zero handles
				this.hInternet = IntPtr.Zero;
				this.hConnection = IntPtr.Zero;
			}
		}
	}

	/// <summary>
	/// if our session is connected to the server, return its value,
	/// otherwise, IntPtr.Zero 
	/// </summary>
	protected virtual IntPtr Connection
	{
		get { return this.hConnection; }
	}

	/// <summary>
	/// handle WinINet errors as exceptions
	/// </summary>
	protected virtual void HandleWinInetError(string message)
	{
		throw new ApplicationException(message);
	}

	/// <summary>
	/// worker that puts a single file
	/// </summary>
	protected virtual void PutFileImpl(string localFile, string remoteFile)
	{
		if (!FtpPutFile(this.hConnection, localFile, remoteFile, 
			2 /* BINARY */, IntPtr.Zero))
		{
			HandleWinInetError("FtpPutFile failed");
		}
	}

	/// <summary>
	/// method to retrieve a single file
	/// </summary>
	protected virtual void GetFileImpl(string localFile, string remoteFile)
	{
		if (!FtpGetFile(this.hConnection, remoteFile, localFile,
			false, 0, 0, 0))
		{
			HandleWinInetError("FtpGetFile failed");
		}
	}
	
	public string funFTPFirstFile(string strPath)
	{
		Connected=true;
		string fileName="";
		try
		{
			FtpFindFirstFile(this.hConnection, strPath, myFileData,0,IntPtr.Zero);

			fileName=myFileData.fileName;
		
		}
		catch(Exception e)
		{
			Console.Write(e.Message);
		}
		finally
		{
			Connected=false;
		}
		return fileName;

	
	}
	public string funFTPNextFile(ulong hFind)
	{
		string fileName="";
		try
		{
			InternetFindNextFile((IntPtr)(long)hFind,myFileData);
			fileName= myFileData.fileName; 
		
		}
		catch(Exception e)
		{
			Console.Write(e.Message);
		}
		return fileName;
	}

	public void funFTPGetDir(string strDir)
	{
	    Connected=true;
		try
		{
		
			System.Text.StringBuilder sbDir = new System.Text.StringBuilder(256);
			uint dirLen = 256;
			FtpGetCurrentDirectory(this.hConnection, sbDir, ref dirLen);
		
		
		}
		catch(Exception e)
		{
			Console.WriteLine(e.Message);
		}
		finally
		{
			Connected=false;
		}
	}		
}
