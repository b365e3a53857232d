using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio.My
{
    /// <summary>
    /// Application configuration.
    /// </summary>
    [GeneratedCode("MyTemplate", "11.0.0.0")]
    [HideModuleName]
    [StandardModule]
    internal sealed class MyProject
    {
        private static readonly ThreadSafeObjectProvider<MyComputer> m_ComputerObjectProvider = new ThreadSafeObjectProvider<MyComputer>();

        private static readonly ThreadSafeObjectProvider<MyApplication> m_AppObjectProvider = new ThreadSafeObjectProvider<MyApplication>();

        private static readonly ThreadSafeObjectProvider<Microsoft.VisualBasic.ApplicationServices.User> m_UserObjectProvider = new ThreadSafeObjectProvider<Microsoft.VisualBasic.ApplicationServices.User>();

        /// <summary>
        /// Access to My.Computer.  Returns the one per thread instance of My.Computer.
        /// </summary>
        /// <value>Returns a MyComputer instance</value>
        [HelpKeyword("My.Computer")]
        internal static MyComputer Computer
        {
            [DebuggerHidden]
            get
            {
                MyComputer result = m_ComputerObjectProvider.GetInstance;
                return result;
            }
        }

        /// <summary>
        /// Access to My.Application.  Returns the one per thread instance of My.Application.
        /// </summary>
        /// <value>Returns a MyApplication instance</value>
        [HelpKeyword("My.Application")]
        internal static MyApplication Application
        {
            [DebuggerHidden]
            get
            {
                MyApplication result = m_AppObjectProvider.GetInstance;
                return result;
            }
        }

        /// <summary>
        /// Access to My.User.  Returns the one per thread instance of My.User.
        /// </summary>
        /// <value>Returns a User instance</value>
        [HelpKeyword("My.User")]
        internal static Microsoft.VisualBasic.ApplicationServices.User User
        {
            [DebuggerHidden]
            get
            {
                Microsoft.VisualBasic.ApplicationServices.User result = m_UserObjectProvider.GetInstance;
                return result;
            }
        }

        // Thread safe support for My.Application, My.User Providers


        /// <summary>
        /// This class supports the My group of objects, for example My.Forms or My.WebServices.
        /// It is not intended to be used directly from your code.  This class allows for the
        /// creation/management of instances of an object in a thread-safe manner.  Every
        /// thread will get its own instance of the requested type.
        /// </summary>
        /// <typeparam name="T">The type of the provided instance</typeparam>
        [EditorBrowsable(EditorBrowsableState.Never)]
        [ComVisible(false)]
        internal sealed class ThreadSafeObjectProvider<T> where T : new()
        {
            [DebuggerHidden]
            [EditorBrowsable(EditorBrowsableState.Never)]
            public ThreadSafeObjectProvider()
            {
                m_Context = new Microsoft.VisualBasic.MyServices.Internal.ContextValue<T>();
            }

            internal T GetInstance
            {
                [DebuggerHidden]
                get
                {
                    var context = m_Context.Value;
                    if (context == null)
                    {
                        context = new T();
                        m_Context.Value = context;
                    }

                    return context;
                }
            }

            private readonly Microsoft.VisualBasic.MyServices.Internal.ContextValue<T> m_Context;
        }
    }


}
