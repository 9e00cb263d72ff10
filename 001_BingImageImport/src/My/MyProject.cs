/*
 * Adds the MyWebServices group to MyProject, reached through MyProject.WebServices. Its
 * MyGroupCollection attribute names SoapHttpClientProtocol as the group's base type and the two
 * helpers below as its create and dispose methods. The overridden object members are hidden from
 * the editor and only forward to the base.
 */
#pragma warning disable CS8981
using System;
using System.Runtime.CompilerServices;

namespace BingImageImport.My
{


    internal static partial class MyProject
    {
        [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
        [global::Microsoft.VisualBasic.MyGroupCollection("System.Web.Services.Protocols.SoapHttpClientProtocol", "Create__Instance__", "Dispose__Instance__", "")]
        internal sealed class MyWebServices
        {
            [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
            [global::System.Diagnostics.DebuggerHidden()]
            internal new Type GetType() => typeof(MyWebServices);

            [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
            [global::System.Diagnostics.DebuggerHidden()]
            public override string ToString() => base.ToString();

            [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
            [global::System.Diagnostics.DebuggerHidden()]
            public override bool Equals(object o) => base.Equals(RuntimeHelpers.GetObjectValue(o));

            [global::System.Diagnostics.DebuggerHidden()]
            [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
            public override int GetHashCode() => base.GetHashCode();

            /// <summary>
            /// Creates lazily: a non-null instance is returned unchanged, and only a null one is
            /// replaced by a new T.
            /// </summary>
            [global::System.Diagnostics.DebuggerHidden()]
            private static T Create__Instance__<T>(T instance) where T : new()
            {
                return instance is null ? new T() : instance;
            }

            /// <summary>
            /// Only resets the caller's reference to its default; nothing is disposed, and the next
            /// Create__Instance__ call builds a fresh object.
            /// </summary>
            [global::System.Diagnostics.DebuggerHidden()]
            private void Dispose__Instance__<T>(ref T instance)
            {
                instance = default;
            }

            [global::System.Diagnostics.DebuggerHidden()]
            [global::System.ComponentModel.EditorBrowsable(global::System.ComponentModel.EditorBrowsableState.Never)]
            public MyWebServices()
            {
            }
        }
    }
}
#pragma warning restore CS8981
