/*
 * Declares a COM-invisible writer filter that takes all its behavior from DSBaseWriterFilter.
 */
using System.Runtime.InteropServices;

namespace RenvoLor {
    [ComVisible(false)]
    [Guid("36A5F770-FE4C-11CE-A8ED-00AA002FEAB5")]
    class NativeDumpFilter : DSBaseWriterFilter {
    }
}
