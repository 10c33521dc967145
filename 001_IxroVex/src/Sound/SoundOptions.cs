namespace IxroVex.Sound
{
  #region Enumerations

  /// <summary>
  /// Options for the sound played.
  /// </summary>
  public enum SoundOptions
  {
    /// <summary>
    /// Start playing the sound and return immediately.
    /// </summary>
    Asynchronous = 0x00000001,

    /// <summary>
    /// Start playing the sound and wait until the sound is finished before returning.
    /// </summary>
    Synchronous = 0x00000000,

    /// <summary>
    /// Start playing the sound and return immediately. Loop playing the sound until stopped.
    /// </summary>
    AsynchronousLoop = 0x00000009
  }

  #endregion
}
