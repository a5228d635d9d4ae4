/*
 * Wizard button states: locked, unlocked, and a separate back-lock state.
 */
namespace LEEDSpreadsheetTool {
    public enum wzdBtnState { btn_lock, btn_unlock, btn_lock_back };
}
