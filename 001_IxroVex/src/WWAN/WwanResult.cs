/*
 * Result codes as UInt32: 0 is Success, 1 is partial success, 2 to 21 cover SIM, PIN, registration
 * and service failures, and a second block from 256 covers mailbox, message, coding and address
 * errors.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WwanResult : UInt32
  {
    Success = 0,
    SuccessPartial = 1,
    Failure = 2,
    NoSim = 3,
    BadSim = 4,
    SimRejected = 5,
    NotInitialized = 6,
    SubsidyLocked = 7,
    PinLocked = 8,
    PukLocked = 9,
    Pin2Locked = 10,
    Puk2Locked = 11,
    NetworkPwdLocked = 12,
    DevicePwdLocked = 13,
    WrongPassword = 14,
    PasswordIgnored = 15,
    RegistrationDenied = 16,
    NoProvidersFound = 17,
    NoActiveProvider = 18,
    NotAttached = 19,
    MaxActivatedContexts = 20,
    ServiceUnavailable = 21,
    InvalidMailboxIndex = 256,
    InvalidMessageIndex = 257,
    NoDcsConversion = 258,
    PduDecodeError = 259,
    RequestRejected = 260,
    MailboxNotWritable = 261,
    AddressTooLong = 262,
    AddressInvalid = 263,
    MessageTooLong = 264,
    UnknownError = 265,

    /// <summary>
    /// Takes 266, one past UnknownError, because an enum member without a value follows the
    /// previous one.
    /// </summary>
    Max
  }

  #endregion
}
