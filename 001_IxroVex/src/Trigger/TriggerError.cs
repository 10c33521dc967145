/*
 * Result codes for trigger operations, based on uint; zero is Success and every other value, from
 * 1 to 13, names one failure.
 */
namespace IxroVex.Trigger
{
  #region Enumerations

  public enum TriggerError : uint
  {
    Success = 0,
    UnknownError = 1,
    InternalError = 2,
    InvalidEventListener = 3,
    InvalidFlagsSet = 4,
    EventNotSent = 5,
    CommunicationFailure = 6,
    AlreadyRegistered = 7,
    NotRegistered = 8,
    MappingExists = 9,
    MappingNotFound = 10,
    ExclusiveMappingExists = 11,
    NotInitialized = 12,
    OperationNotSupported = 13
  }

  #endregion
}
