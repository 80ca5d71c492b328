using System;
using System.Runtime.InteropServices;

namespace Dravarel.MGDS
{
  /// <summary>VELVOVO messages from isimsg11.dll</summary>
  /// <remarks>
  /// <p>Many VELVOVO functions need to convert numbers to their strings and this class is used to
  /// request the corresponding text.</p>
  /// </remarks>
  internal class VelvovoMessage
  {
    /// <summary>Error message</summary>
    public const uint IDS_VELVOVO_CADFILER_APP_ERROR = 214U;
    /// <summary>Error message</summary>
    public const uint IDS_VELVOVO_CADLINK_APP_ERROR = 215U;
    /// <summary>Error message</summary>
    public const uint IDS_VELVOVO_CADLINK_ARRAY_ERROR = 216U;
    /// <summary>Error message</summary>
    public const uint IDS_VELVOVO_CADLINK_CONVSTARTFAIL = 222U;
    /// <summary>Error message</summary>
    public const uint IDS_VELVOVO_CADLINK_CONVSTARTTIMEOUT = 223U;

    [DllImport("user32.dll",
      CharSet=CharSet.Unicode, ExactSpelling=true, EntryPoint="LoadStringW")]
    private static extern int LoadStringW(IntPtr hInstance, uint uID,
                                          out IntPtr lpBuffer, int nBufferMax);

    [DllImport("kernel32.dll",
      CharSet=CharSet.Unicode, EntryPoint="GetModuleHandle")]
    private static extern IntPtr GetModuleHandle(string lpModuleName);

    /// <summary>Convert VELVOVO message number to string</summary>
    /// <param name="id">VELVOVO message number</param>
    /// <returns>Message text</returns>
    public static string velvovoMsg(uint id)
    {
      // The module handle is looked up only once and then cached in hInstance for later calls.
      if (hInstance == new IntPtr(0))
      {
        // GetModuleHandle does not load the library, so isimsg11.dll must already be loaded in the
        // process.
        hInstance = GetModuleHandle(@"isimsg11.dll");
      }

      IntPtr txtPtr;
      // With nBufferMax of 0, LoadStringW returns a pointer to the resource text itself, and len
      // is that text's length in characters.
      int len = LoadStringW(hInstance, id, out txtPtr, 0);
      // The resource text need not be null-terminated, so the length must be passed explicitly.
      return Marshal.PtrToStringUni(txtPtr, len);
    }

    private static IntPtr hInstance = new IntPtr(0);
  }
}
