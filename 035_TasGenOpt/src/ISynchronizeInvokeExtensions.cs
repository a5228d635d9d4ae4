using System.ComponentModel;
using System;

namespace TasGenOpt
{
    public static class ISynchronizeInvokeExtensions
    {
        /// <summary>
        /// Allows the InvokeRequired / Action syntax provided by ISynchronizeInvoke to be called without
        /// passing in the object that is to be invoked.
        /// 
        /// eg.
        /// this.Invoke((MethodInvoker)delegate
        ///        {
        ///            label.Text = "test";
        ///        });
        /// becomes
        /// label.InvokeEx(x=> x.Text = "test");
        /// </summary>
        public static void InvokeEx<T>(this T @this, Action<T> action) where T :
               ISynchronizeInvoke
        {
            // Off the owning thread, Invoke runs the action synchronously on that thread and
            // blocks the caller until it completes. On the owning thread the action runs inline.
            if (@this.InvokeRequired)
            {
                @this.Invoke(action, new object[] { @this });
            }
            else
            {
                action(@this);
            }
        }
    }
}
