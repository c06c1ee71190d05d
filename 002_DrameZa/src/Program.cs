/*
 * Entry point that turns on visual styles and then runs the shared default main form as the
 * application window.
 */
using System;
using System.Windows.Forms;

namespace DrameZa
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.Run(My.MyProject.Forms.DrameZa);
        }
    }
}
