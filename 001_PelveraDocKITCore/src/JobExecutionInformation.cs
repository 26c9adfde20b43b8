/*
 * Holds one job run's project name, execution result, start time and end time as XML-serializable
 * elements.
 */
using System;
using System.Xml.Serialization;

using Pelvera.DocKIT.UX.View;

namespace Pelvera.DocKIT.Core
{
    [Serializable]
    public class JobExecutionInformation
    {
        [XmlElement]
        public string Project { get; set; }

        [XmlElement]
        public ExecutionResult Result { get; set; }

        [XmlElement]
        public DateTime StartTime { get; set; }

        [XmlElement]
        public DateTime EndTime { get; set; }
    }
}
