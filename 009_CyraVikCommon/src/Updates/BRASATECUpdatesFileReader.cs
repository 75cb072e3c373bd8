using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using Newtonsoft.Json.Serialization;
using System;
using System.IO;

namespace CyraVik.Common.Updates
{
    internal class BRASATECUpdatesJSONFileReader : ISSIUpdatesFileReader
    {
        public BRASATECUpdateInfo ReadUpdateInfoFile(StreamReader sr)
        {
            return JsonConvert.DeserializeObject<BRASATECUpdateInfo>(sr.ReadToEnd(), new IsoDateTimeConverter { DateTimeFormat = "MM-dd-yyyy" });
        }
        public BRASATECUpdateInfo ReadUpdateInfoFile(string text)
        {
            return JsonConvert.DeserializeObject<BRASATECUpdateInfo>(text, new IsoDateTimeConverter { DateTimeFormat = "MM-dd-yyyy" });
        }
    }

    internal class BRASATECUpdatesTextFileReader : ISSIUpdatesFileReader
    {
        //For previously used text format
        public BRASATECUpdateInfo ReadUpdateInfoFile(StreamReader sr)
        {
            BRASATECUpdateInfo info = new BRASATECUpdateInfo();

            if (sr != null)
            {
                string line;

                //First line is the file's application name which we will ignore
                line = sr.ReadLine();

                if (line.StartsWith("AppName=")) //double ensure we are looking at the correct file - ignore if text format file is used and not json format file
                {
                    //File Name
                    line = sr.ReadLine();
                    info.CurrentVersion = line.Substring("CurrentVersion=".Length);
                    //File Date
                    line = sr.ReadLine();
                    info.BuildDate = DateTime.Parse(line.Substring("BuildDate=".Length));
                    //Download Link
                    line = sr.ReadLine();
                    info.DownloadZipFile = line.Substring("DownloadFiles=".Length);
                    return info;
                }
                else
                    return null;
            }
            else
                return null;
        }

        public BRASATECUpdateInfo ReadUpdateInfoFile(string text)
        {
            return null;
        }
    }
}
