using System;
using System.Threading;

namespace Dravarel.MGDS
{
  /// <summary>API connection handle</summary>
  public class Conversation : IDisposable
  {
    /// <summary>
    /// Passing 0 as the session ID accepts a connection from any client process.
    /// </summary>
    public const int AnySession = 0;
    
    public Conversation()
    {
      _started  = false;
      _disposed = false;
    }

    /// <summary>Indication of whether the instance is started</summary>
    public bool Started { get { return _started; } }
    
    /// <summary>Start the connection</summary>
    /// <param name="sessionID">Process identifier of client or 0 (0 == AnySession)</param>
    /// <param name="timeout">Time to wait for connection</param>
    public void Start(int sessionID, int timeout)
    {
      if (_disposed)
      {
        throw new ObjectDisposedException(GetType().FullName);
      }
      // Earlier errors are cleared first, so a failure here is reported with this call's own
      // error.
      MCad.CadClearErrors();
      // Starting twice is harmless because a second call never opens another connection.
      if (!_started)
      {
        Conv.Ret ret = (Conv.Ret)MCad.CadConvStartEx(sessionID, Conv.Ref.RefCount, timeout);
        // A result of 0 means failure and Timeout means no connection was made in time, and each
        // raises its own message.
        if (ret == Conv.Ret.Fail || ret == Conv.Ret.Timeout)
        {
          Cad.ApiErrorException("Conversation.Start",
                                (ret == Conv.Ret.Fail ? VelvovoMessage.IDS_VELVOVO_CADLINK_CONVSTARTFAIL
                                          : VelvovoMessage.IDS_VELVOVO_CADLINK_CONVSTARTTIMEOUT));
        }
        _started = true;
      }
    }
    
    /// <summary>Start the connection</summary>
    public void Start()
    {
      // Waits 5000 for a connection from any session.
      Start(AnySession, 5000);
    }

    /// <summary>Stop an existing connection</summary>
    public void Stop()
    {
      if (_started)
      {
        MCad.CadConvStop();
      }
      // The flag is always cleared, so Stop can be called any number of times.
      _started = false;
    }

    /// <summary>
    /// The finalizer stops a connection that was never disposed.
    /// </summary>
    ~Conversation()
    {
      Stop();
    }
    
    /// <summary>Destroy (or release) the conversation</summary>
    public void Dispose()
    {
      if (!_disposed)
      {
        Stop();
        _disposed = true;
        // The finalizer is suppressed only after Stop has run, so the connection is closed exactly
        // once.
        GC.SuppressFinalize(this);
      }
    }

    private bool _started;
    private bool _disposed;
  }
}
