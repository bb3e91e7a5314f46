/*
 * Flag set recording whether an item is visible and whether it is enabled.
 */
using System;

namespace Quest.PowerGUI.Configuration
{
    [Flags()]
    public enum LockdownStatus
    {
        NotVisibleNotEnabled,
        Visible,
        Enabled
    }
}
