// Stand-in for the product's installer, which the update stand-in (webstub.py) serves as the
// update download. It installs nothing: it appends a line to $INSTALL_LOG (default: installed.txt
// in the working folder) so that a run can see it was started. Built by build.sh with mcs.
using System;
using System.IO;

class StockTickerSetup
{
    static void Main(string[] args)
    {
        string log = Environment.GetEnvironmentVariable("INSTALL_LOG") ?? "installed.txt";
        File.AppendAllText(log, "StockTickerSetup started at " + DateTime.Now.ToString("s") + Environment.NewLine);
    }
}
