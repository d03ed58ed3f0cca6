/*
 * Runs the live-view form in a single-threaded WinForms message loop.
 */
using System;
using System.Windows.Forms;

namespace uEye_DotNet_SimpleLive
{
  static class Program
  {
    [STAThread]
    static void Main()
    {
      Application.Run(new uEye_DotNet_Simple_Live());
    }
  }
}
