using System;
using System.IO;
using System.Net;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace BingImageImport
{
    public partial class Form1
    {

        public Form1()
        {
            Load += Form1_Load;
            InitializeComponent();
        }

        /// <summary>
        /// Fallback download into a folder other than the target; returns "OK" on success and null
        /// when the connection or the save fails. The last argument is not used.
        /// </summary>
        private object bytesjpgNET_DOCU(string url, string konyvtarDOC, string kepnev, string konyvtar)
        {
            object bytesjpgNET_DOCURet = default;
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
                return bytesjpgNET_DOCURet;
            }

            FileStream fs = null;
            try
            {
                var webStream = szerverValasz.GetResponseStream();
                var binReader = new BinaryReader(webStream);

                // Reads the whole picture, however large.
                var kep = new MemoryStream();
                binReader.BaseStream.CopyTo(kep);
                byte[] baDataBuffer = kep.ToArray();
                binReader.Close();
                // FileMode.Create overwrites an existing file of the same name.
                fs = new FileStream(konyvtarDOC + kepnev, FileMode.Create);
                var binwriter = new BinaryWriter(fs);
                binwriter.Write(baDataBuffer);
                fs.Close();
                binwriter.Close();
                binwriter.Dispose();
                fs.Dispose();
            }
            catch (Exception)
            {
                valasz = "NEM";
                return bytesjpgNET_DOCURet;
            }
            finally
            {
                szerverValasz.Close();
                fs?.Dispose();
            }

            bytesjpgNET_DOCURet = valasz;
            return bytesjpgNET_DOCURet;
        }

        /// <summary>
        /// Downloads straight into the target folder. Returns null when no connection could be
        /// made, "NEM" when reading or saving failed, and "OK" otherwise.
        /// </summary>
        private object bytesjpgNET(string url, string konyvtar, string kepnev)
        {
            object bytesjpgNETRet = default;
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
                return bytesjpgNETRet;
            }

            FileStream fs = null;
            try
            {
                var webStream = szerverValasz.GetResponseStream();
                var binReader = new BinaryReader(webStream);

                var kep = new MemoryStream();
                binReader.BaseStream.CopyTo(kep);
                byte[] baDataBuffer = kep.ToArray();
                binReader.Close();
                fs = new FileStream(konyvtar + kepnev, FileMode.Create);
                var binwriter = new BinaryWriter(fs);
                binwriter.Write(baDataBuffer);
                fs.Close();
                binwriter.Close();
                fs.Dispose();
                binwriter.Dispose();
            }
            catch (Exception)
            {
                // Unlike the fallback, a save failure here returns "NEM" so the caller can retry
                // elsewhere.
                valasz = "NEM";
            }
            finally
            {
                szerverValasz.Close();
                fs?.Dispose();
            }

            bytesjpgNETRet = valasz;
            return bytesjpgNETRet;
        }

        private void Form1_Load(object sender, EventArgs e)
        {
            object args = Environment.GetCommandLineArgs();
            // Forces TLS 1.2 before any request, because the server may refuse older protocols.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;

            try
            {
                string commandline;

                // Exactly one argument after the program path is used as it is; a count of 2
                // includes the program path.
                if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(NewLateBinding.LateGet(args, null, "length", new object[] { }, null, null, null), 2, false)))
                {
                    commandline = NewLateBinding.LateIndexGet(args, new object[] { 1 }, null).ToString();
                }
                else
                {
                    commandline = "";
                    // More arguments mean the text was split at spaces, so they are joined again
                    // with single spaces. For example "a;b" and "c.jpg;" become "a;b c.jpg;".
                    int loopTo = Conversions.ToInteger(Operators.SubtractObject(NewLateBinding.LateGet(args, null, "length", new object[] { }, null, null, null), 1));
                    for (int i = 1; i <= loopTo; i++)
                    {
                        commandline = commandline + NewLateBinding.LateIndexGet(args, new object[] { i }, null).ToString();
                        if (Conversions.ToBoolean(Operators.ConditionalCompareObjectLess(i, Operators.SubtractObject(NewLateBinding.LateGet(args, null, "length", new object[] { }, null, null, null), 1), false)))
                        {
                            if (Conversions.ToBoolean(Operators.ConditionalCompareObjectNotEqual(NewLateBinding.LateIndexGet(args, new object[] { i }, null), " ", false)))
                            {
                                commandline = commandline + " ";
                            }
                        }
                    }
                }

                // Expects "address;folder;file name"; with fewer parts the index throws, and the
                // empty catch below just closes the form.
                object szetszedettCommandSor = commandline.Split(';');
                string httpcim = Conversions.ToString(NewLateBinding.LateIndexGet(szetszedettCommandSor, new object[] { 0 }, null));
                string utvonalMP = Conversions.ToString(NewLateBinding.LateIndexGet(szetszedettCommandSor, new object[] { 1 }, null));
                string kepnev = Conversions.ToString(NewLateBinding.LateIndexGet(szetszedettCommandSor, new object[] { 2 }, null));
                string ujutvonal;
                string ret;
                ret = Conversions.ToString(bytesjpgNET(httpcim, utvonalMP, kepnev));

                if (string.Compare(ret, "NEM", false) == 0)
                {
                    ujutvonal = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    // Folder and file name are joined by plain concatenation, so a trailing
                    // backslash is needed; the folder from the command line must carry its own.
                    ujutvonal += @"\";

                    bytesjpgNET_DOCU(httpcim, ujutvonal, kepnev, utvonalMP);
                    System.Threading.Thread.Sleep(2000);

                    // Throws if the target file already exists, because File.Copy does not
                    // overwrite by default.
                    System.IO.File.Copy(ujutvonal + kepnev, utvonalMP + kepnev);
                }

                System.Threading.Thread.Sleep(2000);
            }
            catch (Exception)
            {
            }

            // The form only runs this task and closes itself, even when something failed.
            Close();
        }
    }
}
