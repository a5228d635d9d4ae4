/*
 * Three wizard button states named btn_lock, btn_unlock and btn_lock_back.
 */
namespace DaylightAnalysisWizard.WzdEventArgs
{
    public enum wzdBtnState { btn_lock, btn_unlock, btn_lock_back }
}
