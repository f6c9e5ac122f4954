namespace AppRunner {
    internal class Program {
        private static void Main(string[] args) {
            // Fewer than three arguments exits silently, with no message box.
            if (args.Length < 3) {
                return;
            }

            try {
                var processId = int.Parse(args[0]);
                if (args[1] == "install") {
                    try {
                        var process = System.Diagnostics.Process.GetProcessById(processId);
                        // The wait is capped at 30000 ms; if the process is still running after
                        // that, the exception is raised and the application is not started.
                        // HasExited is polled: under Mono, WaitForExit returns at once for a
                        // process that this one did not start.
                        var result = System.Threading.SpinWait.SpinUntil(() => process.HasExited, 30*1000);
                        if (!result) {
                            throw new System.ApplicationException($"Wait for parent process {processId} to exit failed!");
                        }
                    } catch (System.ArgumentException) {
                        // application should not be running so not found
                    }

                    // Runs only in install mode, after the old process has exited or was never
                    // found.
                    System.Diagnostics.Process.Start(args[2]);
                }
            } catch (System.Exception ex) {
                System.Windows.Forms.MessageBox.Show("Failed to launch application: " + ex.ToString());
            }
        }
    }
}
