/*
 * Holds the presentation's timeline settings in a plain property; the constructor and
 * SetupDefaultSettings have empty bodies, so TimelineSettings stays null until a caller assigns
 * it.
 */
using FentaLin.Timeline;

namespace FentaLin
{
    public class PresentationProSettings
    {
       private BRASATECTimelineSettings _timelineSettings;
        public BRASATECTimelineSettings TimelineSettings 
        { 
            get => _timelineSettings; 
            set => _timelineSettings = value; 
        }

        public PresentationProSettings()
        {

        }

        private void SetupDefaultSettings()
        {

        }

    }
}
