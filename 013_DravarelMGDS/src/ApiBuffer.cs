/*
 * Wraps one native API buffer: the constructor begins it for a function code, Execute runs it,
 * UnpackPLink reads a result, and Dispose ends it. Calls made after Dispose raise
 * ObjectDisposedException, and native failures go to Cad.ApiErrorException with the stored
 * function name.
 */
using System;
using System.Runtime.InteropServices;

namespace Dravarel.MGDS
{
  /// <summary>IDisposable API buffers</summary>
  internal class ApiBuffer : IDisposable
  {
    unsafe public ApiBuffer(int functionCode, string functionName)
    {
      m_name = functionName;
      m_apib = CadApiBufferBegin(functionCode);
      if (m_apib == null)
      {
        Cad.ApiErrorException(m_name);
      }
    }
    
    unsafe public void Execute()
    {
      if (m_apib == null)
      {
        throw new ObjectDisposedException(GetType().FullName);
      }
      if (!CadApiBufferExecute(m_apib))
      {
        Cad.ApiErrorException(m_name);
      }
    }

    unsafe public bool UnpackPLink(out int value)
    {
      if (m_apib == null)
      {
        throw new ObjectDisposedException(GetType().FullName);
      }
      // A negative result signals failure and is reported, 0 returns false, and any other value,
      // such as 1, returns true.
      int isPLink = CadApiBufferUnpackPLink(m_apib, out value);
      if (isPLink < 0)
      {
        Cad.ApiErrorException(m_name);
      }
      return (isPLink != 0);
    }

    unsafe public void Dispose()
    {
      if (m_apib != null)
      {
        void * apib = m_apib;
        // Clearing the field before ending the buffer turns a repeated Dispose into a no-op, so
        // the same handle is never ended twice.
        m_apib = null;
        CadApiBufferEnd(apib);
      }
    }
    
    
    [DllImport("mgdslink11.dll")]
    private unsafe static extern void* CadApiBufferBegin(int fncode);
    [DllImport("mgdslink11.dll")]
    private unsafe static extern bool CadApiBufferExecute(void* apib);
    [DllImport("mgdslink11.dll")]
    private unsafe static extern int CadApiBufferUnpackPLink(void* apib, out int value);
    [DllImport("mgdslink11.dll")]
    private unsafe static extern void CadApiBufferEnd(void* apib);
   
    private string m_name;
    unsafe private void * m_apib;
  }

  /// <summary>Function codes of the native API buffers</summary>
  internal static class MgCmdBufferItem
  {
    public const int MG_COMPNT_PLINK = 1;
  }
}
