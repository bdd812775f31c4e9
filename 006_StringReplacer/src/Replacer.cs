/*
 * Reads a file from the current directory, replaces every occurrence of the first argument with
 * the second, and overwrites the file.
 */
namespace StringReplacer
{
	using System;

	class Replacer
	{
		[STAThread]
        static void Main(string[] args) 
        {
			if (args.GetLength(0) < 3) 
			{
                System.Console.WriteLine("Usage: stringreplacer <OldString> <NewString> <File>");
				return;
			}

			String baseDirect ;
			baseDirect = System.IO.Directory.GetCurrentDirectory();

			if (System.IO.File.Exists(baseDirect + "\\" + args[2]))
			{
				System.IO.StreamReader strRead = System.IO.File.OpenText(baseDirect + "\\" + args[2]);
				String strText = strRead.ReadToEnd();
				// The reader is closed here, before the same path is reopened for writing below.
				strRead.Close();

				// Do a string replace

				strText = strText.Replace(args[0], args[1]);

				// CreateText truncates the existing file, so the replaced text fully overwrites
				// it.
				System.IO.TextWriter tw = System.IO.File.CreateText(baseDirect + "\\" + args[2]);
				tw.Write(strText);
				tw.Close();
			} 
			else 
			{
                System.Console.WriteLine("StringReplacer : File does not exist");
			}
		}	
	}
}
