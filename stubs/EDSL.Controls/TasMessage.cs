// Stand-in for the maker's controls library (EDSL.Controls): TasMessage, one progress message a host program posted to a WinMessageInterceptor (type from wParam, value from lParam).
using System;

namespace EDSL.Controls
{
    public class TasMessage
    {
        public TasMessage(TasMessageType messageType, IntPtr value)
        {
            MessageType = messageType;
            Value = value;
        }

        public TasMessageType MessageType { get; }
        public IntPtr Value { get; }
    }
}
