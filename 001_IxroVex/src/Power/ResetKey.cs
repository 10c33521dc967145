/*
 * Numbers the three reset kinds from one, so zero matches no member.
 */
namespace IxroVex.Power
{
  #region Enumerations

  public enum ResetKey
  {
    BoostResetKey = 1,
    ColdResetKey = 2,
    WarmResetKey = 3
  }

  #endregion
}
