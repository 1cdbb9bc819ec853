/*
 * Carries the error text that RaiseError passes to OnError handlers.
 */
using System;

namespace MQSdk
{
    public class MQErrorEventArgs : EventArgs
    {
        public string ErrMsg { get; set; }
    }
}
