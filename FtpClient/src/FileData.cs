using System;
using System.Runtime.InteropServices;

// The record that wininet's FtpFindFirstFile and InternetFindNextFile fill in (Windows' WIN32_FIND_DATA). A class
// with sequential layout, so that the [In, Out] parameters of those calls hand the filled record back.
[StructLayout(LayoutKind.Sequential, CharSet = CharSet.Auto)]
public class FileData
{
	public int fileAttributes;
	public System.Runtime.InteropServices.ComTypes.FILETIME creationTime;
	public System.Runtime.InteropServices.ComTypes.FILETIME lastAccessTime;
	public System.Runtime.InteropServices.ComTypes.FILETIME lastWriteTime;
	public int fileSizeHigh;
	public int fileSizeLow;
	public int reserved0;
	public int reserved1;
	[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 260)]
	public string fileName;
	[MarshalAs(UnmanagedType.ByValTStr, SizeConst = 14)]
	public string alternateFileName;
}
