/*
 * Lazily provides one shared main form instance for the rest of the program.
 */
namespace DrameZa.My
{
    /// <summary>
    /// The default instance of the main form, reached as My.MyProject.Forms.DrameZa.
    /// </summary>
    internal static class MyProject
    {
        internal static class Forms
        {
            private static global::DrameZa.DrameZa m_DrameZa;

            internal static global::DrameZa.DrameZa DrameZa
            {
                get
                {
                    // Checking IsDisposed means a closed form is replaced by a new one rather than
                    // handed back unusable.
                    if (m_DrameZa == null || m_DrameZa.IsDisposed)
                    {
                        m_DrameZa = new global::DrameZa.DrameZa();
                    }
                    return m_DrameZa;
                }
            }
        }
    }
}
