/*
 * Voice capability classes as uint codes, distinguishing no voice, voice separate from data, and
 * simultaneous voice and data; Max is 4.
 */
#region Namespaces


#endregion

namespace IxroVex.WWAN
{
  #region Nested Types

  public enum WWAN_VOICE_CLASS : uint
  {
    WwanVoiceClassUnknown		                    = 0,
    WwanVoiceClassNoVoice		                    = 1,
    WwanVoiceClassSeparateVoiceData		          = 2,
    WwanVoiceClassSimultaneousVoiceData		      = 3,
    WwanVoiceClassMax		                        = 4
  }

  #endregion
}
