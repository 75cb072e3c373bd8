/*
 * Records the name, version, company and comments of two programs, the one holding the source data
 * and the one that exported it, all as plain strings.
 */
namespace ElvaZa.IPMDAR
{
    public class IPMDAR_SourceSoftwareMetadata
    {
        public string Data_SoftwareName { get; set; }
        public string Data_SoftwareVersion { get; set; }
        public string Data_SoftwareCompanyName { get; set; }
        public string Data_SoftwareComments { get; set; }
        public string Export_SoftwareName { get; set; }
        public string Export_SoftwareVersion { get; set; }
        public string Export_SoftwareCompanyName { get; set; }
        public string Export_SoftwareComments { get; set; }
    }
}
