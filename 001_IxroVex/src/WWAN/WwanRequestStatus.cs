/*
 * Status codes for requests, as UInt32; zero is Success and codes 1 to 9 each name a distinct
 * failure reason.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WwanRequestStatus : UInt32
  {
    Success = 0,
    Failure = 1,
    NotInitialized = 2,
    DriverNotRunning = 3,
    InvalidParameter = 4,
    EventHandleInvalid = 5,
    OutOfMemory = 6,
    BufferTooSmall = 7,
    AccessDenied = 8,
    AccessFlagNotSet = 9
  }

  #endregion
}
