/*
 * Zero means success, positive values name specific failures, and minus one is the catch-all
 * Unknown.
 */
namespace IxroVex.RFID
{
  #region Enumerations

  internal enum RfidErrorCode
  {
    Success = 0,
    DeviceNotAvailable = 1,
    UnknownDevice = 2,
    InvalidDevice = 3,
    OperationFailed = 4,
    TagLocked = 5,
    NoSpace = 6,
    DeviceNotFound = 7,

    Unknown = -1
  }

  #endregion
}
