using System;

namespace My {
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)]
    [System.Runtime.InteropServices.ComVisible(false)]
    internal sealed class ThreadSafeObjectProvider<T> where T : new() {
        
        [ThreadStatic()]
        private static T m_ThreadStaticValue;
        
        internal T GetInstance {
            [System.Diagnostics.DebuggerHidden()]
            get {
                if ((m_ThreadStaticValue == null)) {
                    m_ThreadStaticValue = new T();
                }
                return m_ThreadStaticValue;
            }
        }
    }
}
