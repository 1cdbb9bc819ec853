/*
 * Carries the typed response that RaiseComplete passes to OnComplete handlers.
 */
using System;
using MQDomain;

namespace MQSdk
{
    public class MQNotifyEventArgs<T>:EventArgs
        where T:MQResponse
    {
        public T Response { get; set; }
    }
}
