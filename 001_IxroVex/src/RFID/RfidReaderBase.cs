/*
 * Defines what an RFID reader exposes: reader details, supported tag kinds, a tag scan returning
 * an int, its tags, name and disposal.
 */
#region Namespaces

using System;

#endregion

namespace IxroVex.RFID
{
  #region Interfaces

  internal interface RfidReaderBase:IDisposable
  {
    void Dispose();
    string[] GetReaderInformation();
    string[] EnumerateSupportedTags();
    int ScanForAvailableTags();

    RfidTag[] Tags { get; }
    string Name { get; }
  }

  #endregion
}
