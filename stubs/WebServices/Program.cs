// Stand-in for the vendor's web services at General.Default.Server (Library.asmx, User.asmx and
// ProductServices.asmx), which cannot be had: a program that answers them on this machine from a
// data folder (see Store) until it is stopped.
using System;
using System.IO;
using System.Threading;

namespace WebServices
{
	static class Program
	{
		static void Main(string[] args)
		{
			if (args.Length != 1)
			{
				Console.Error.WriteLine("usage: mono WebServices.exe DATAFOLDER");
				Environment.Exit(2);
			}
			Directory.CreateDirectory(args[0]);
			new Server(args[0]).Start();
			Console.WriteLine("Serving " + args[0] + " at " + Server.Prefix + "WebServices/");
			Thread.Sleep(Timeout.Infinite);
		}
	}
}
