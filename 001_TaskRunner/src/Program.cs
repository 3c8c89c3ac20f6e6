/*
 * EDCTaskRunner.exe "<task name>": what the Task Scheduler (and a scheduled connection's Run now)
 * starts. The form's constructor reads the task name from the command line, loads
 * TaskSettings\<name>\, checks the licence and starts the copy; it closes itself when it cannot
 * run (an expired licence, a task that cannot be read), and then there is no window to show.
 */
using System;
using System.Windows.Forms;

namespace TaskRunner
{
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            frmTaskRunner runner = new frmTaskRunner();
            if (!runner.IsDisposed)
            {
                Application.Run(runner);
            }
        }
    }
}
