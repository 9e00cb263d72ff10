/*
 * Runs as a one-shot downloader. On form load it reads a command line of the form
 * url;folder;filename, fetches the URL over TLS 1.2 and writes the response bytes to
 * folder+filename. If the connection cannot be made, a message box is shown. If the response
 * arrives but saving fails, the picture is downloaded again into the user's Documents folder and
 * copied from there into the target folder. The form then closes itself, ending the program after
 * one attempt.
 */
using System;
using System.IO;
using System.Net;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace BingImageImport
{
    public partial class Form1
    {

        /// <summary>
        /// Load is subscribed before InitializeComponent so the handler is in place before the form
        /// is shown; all the work happens there.
        /// </summary>
        public Form1()
        {
            Load += Form1_Load;
            InitializeComponent();
        }

        /// <summary>
        /// Fallback download that saves into konyvtarDOC + kepnev. Returns null on a connection or
        /// write failure and "OK" otherwise.
        /// </summary>
        private string bytesjpgNET_DOCU(string url, string konyvtarDOC, string kepnev, string konyvtar)
        {
            HttpWebRequest szerverkapcsolat;
            WebResponse szerverValasz;

            try
            {
                szerverkapcsolat = (HttpWebRequest)WebRequest.Create(url);
                // GetResponse throws both when no connection can be made and on non-success HTTP
                // status codes, so both cases reach the message box.
                szerverValasz = szerverkapcsolat.GetResponse();
            }
            catch (Exception)
            {
                Interaction.MsgBox("Nem sikerült a kapcsolatot létrehozni a BING szerverrel !!! Windows vagy az antivirus blokkolja a kapcsolatot !!! ", MsgBoxStyle.OkOnly);
                return null;
            }

            FileStream fs = null;
            try
            {
                var webStream = szerverValasz.GetResponseStream();

                // Reads the whole picture, however large.
                var kep = new MemoryStream();
                webStream.CopyTo(kep);
                byte[] baDataBuffer = kep.ToArray();
                webStream.Close();
                // Folder and name are joined by plain concatenation, so the folder must end with a
                // separator, e.g. "C:\pics\" + "a.jpg". FileMode.Create overwrites an existing
                // file.
                fs = new FileStream(konyvtarDOC + kepnev, FileMode.Create);
                var binwriter = new BinaryWriter(fs);
                binwriter.Write(baDataBuffer);
                binwriter.Close();
            }
            catch (Exception)
            {
                return null;
            }
            finally
            {
                // The response is closed whether or not saving worked. fs?.Dispose covers a stream
                // that was opened when the writer threw before closing it.
                szerverValasz.Close();
                fs?.Dispose();
            }

            return "OK";
        }

        /// <summary>
        /// Primary download with the same steps. Null means no connection (the message was already
        /// shown), "NEM" means the response came but reading or saving failed, and "OK" means the
        /// file was written.
        /// </summary>
        private string bytesjpgNET(string url, string konyvtar, string kepnev)
        {
            string valasz = "OK";
            HttpWebRequest szerverkapcsolat;
            WebResponse szerverValasz;

            try
            {
                szerverkapcsolat = (HttpWebRequest)WebRequest.Create(url);
                szerverValasz = szerverkapcsolat.GetResponse();
            }
            catch (Exception)
            {
                Interaction.MsgBox("Nem sikerült a kapcsolatot létrehozni a BING szerverrel !!! Windows vagy az antivirus blokkolja a kapcsolatot !!! ", MsgBoxStyle.OkOnly);
                return null;
            }

            FileStream fs = null;
            try
            {
                var webStream = szerverValasz.GetResponseStream();

                var kep = new MemoryStream();
                webStream.CopyTo(kep);
                byte[] baDataBuffer = kep.ToArray();
                webStream.Close();
                fs = new FileStream(konyvtar + kepnev, FileMode.Create);
                var binwriter = new BinaryWriter(fs);
                binwriter.Write(baDataBuffer);
                binwriter.Close();
            }
            catch (Exception)
            {
                valasz = "NEM";
            }
            finally
            {
                szerverValasz.Close();
                fs?.Dispose();
            }

            return valasz;
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            string[] args = Environment.GetCommandLineArgs();
            // Applies to every later HttpWebRequest in the process, so it must be set before the
            // first request.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            try
            {
                string commandline;

                if (args.Length == 2)
                {
                    commandline = args[1];
                }
                else
                {
                    commandline = "";
                    for (int i = 1; i <= args.Length - 1; i++)
                    {
                        commandline = commandline + args[i];
                        if (i < args.Length - 1)
                        {
                            if (args[i] != " ")
                            {
                                commandline = commandline + " ";
                            }
                        }
                    }
                }

                // Fewer than three ';'-separated parts makes the indexing throw, which the outer
                // catch swallows. An empty command line splits into one element, so it ends the
                // same way.
                string[] szetszedettCommandSor = commandline.Split(';');
                string httpcim = szetszedettCommandSor[0];
                string utvonalMP = szetszedettCommandSor[1];
                string kepnev = szetszedettCommandSor[2];
                string ret = bytesjpgNET(httpcim, utvonalMP, kepnev);

                // Only a failed save triggers the fallback; a null result (no connection) skips
                // it.
                if (ret == "NEM")
                {
                    string ujutvonal = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    ujutvonal += @"\";

                    bytesjpgNET_DOCU(httpcim, ujutvonal, kepnev, utvonalMP);
                    System.Threading.Thread.Sleep(2000);

                    // If the fallback download failed, or the target already exists, File.Copy
                    // throws and the outer catch swallows it.
                    File.Copy(ujutvonal + kepnev, utvonalMP + kepnev);
                }

                System.Threading.Thread.Sleep(2000);
            }
            catch (Exception)
            {
            }

            // Closing the only form ends the application.
            Close();
        }
    }
}
