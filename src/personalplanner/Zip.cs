using System.IO;
using ICSharpCode.SharpZipLib.Zip;

namespace personalplanner
{
	/// <summary>
	/// This class is used to compress files using the free SharpZipLib library
	/// </summary>
	public class Zip
	{
		private string StrPathFichier;
		

		public Zip(string StrFiles)
		{
			StrPathFichier = StrFiles;

		}

		/// <summary>
		/// Applies compression to a file.
		/// </summary>
		/// <param name="intLvlZip">a number between 1..9; 1 - fastest compression ; 9 - slowest compression </param>
		/// <param name="pathFisier">Path of file to be compressed</param>
		/// <param name="strExt">Extension of file to be compressed</param>
		/// <returns></returns>
		public bool Compression(int intLvlZip, string pathFisier, string strExt)
		{
			bool reusit = false;
			ZipOutputStream sout = null;
			FileStream fin = null;

			try
			{
				string nume;
		
				int numar = 4096;
				byte[] buffer = new byte[4096];
		
				if (intLvlZip<1) intLvlZip = 1; 
				if (intLvlZip>9) intLvlZip = 9;
				
				nume = Path.GetDirectoryName(pathFisier) + "\\" + Path.GetFileNameWithoutExtension(pathFisier) + strExt;

				sout = new ZipOutputStream(File.Create(nume));

				// Specify Compression Level
				sout.SetLevel(intLvlZip);

				fin = File.OpenRead(StrPathFichier);
				ZipEntry entry  = new ZipEntry(Path.GetFileName(StrPathFichier));
		
				sout.PutNextEntry(entry);

				while (numar > 0) 
				{
					numar = fin.Read(buffer, 0, numar);
					if(numar > 0) 
					{
						sout.Write(buffer,0,numar);
					}
				}

				sout.Finish();
				sout.Close();
				fin.Close();
				
				reusit = true;

				return reusit;
			} 
			catch
			{
				if (fin != null) fin.Close();
				if (sout != null) sout.Close();
				return reusit;
			}
		}
	}
}
