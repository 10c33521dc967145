namespace IxroVex.RFID
{
  #region Enumerations

  /// <summary>
  /// Enumeration containing all supported RFID tag types.
  /// </summary>
  /// <remarks>
  /// Detailed implementations for the different protocols are
  /// not described in this document. Please refer to the original
  /// RFID tag specifications.
  /// </remarks>
  public enum RfidTagType : byte
  {
    /// <summary>
    /// RFID protocal is compliant with ISO15693.
    /// </summary>
    ISO15693 = 1,

    /// <summary>
    /// RFID protocol is propietary to ANSI 250 tags.
    /// </summary>
    ANSI256 = 2,

    /// <summary>
    /// RFID protocol is compilant with ICODE tags.
    /// </summary>
    ICODE = 3,

    /// <summary>
    /// RFID protocal is compliant with TAGIT tags.
    /// </summary>
    TAGIT = 4,

    /// <summary>
    /// RFID protocol is compliant with EPC/UII Air Protocol.
    /// </summary>
    EPC = 5,

    /// <summary>
    /// RFID protocol is propietary to PICOTAG tags,
    /// </summary>
    PICOTAG = 6,

    /// <summary>
    /// RFID protocol is compliant with MICROCHIP tags.
    /// </summary>
    MICROCHIP = 7,
    /// <summary>
    /// The values continue the numbering above without gaps; appending keeps stored byte values
    /// valid.
    /// </summary>
    EPC_CLASS0 = 8,
    EPC_CLASS0_PLUS = 9,
    EPC_CLASS1 = 10,
    EPC_CLASS1_119 = 11,
    ISO18000 = 12,
    EM = 13,
    BISTAR = 14
  }

  #endregion
}
