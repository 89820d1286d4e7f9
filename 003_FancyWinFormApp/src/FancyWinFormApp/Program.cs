/*
 * Enables visual styles, then runs the launcher form until it closes.
 */
using System;
using System.Windows.Forms;

namespace FancyWinFormApp
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.Run(new Form1());
        }
    }
}
