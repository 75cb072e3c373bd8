/*
 * Base for bindable results tied to one focus event; its text shows that event's ID and name, or
 * the default type name when no event is set.
 */
using Prism.Mvvm;

namespace TalteRo.RiskAssessments
{
    public class KeyEventResultsBase : BindableBase
    {
        public KeyEventActivity KeyEvent { get; }

        public KeyEventResultsBase(KeyEventActivity keyEvent)
        {
            KeyEvent = keyEvent;
        }

        public override string ToString()
        {
            if (KeyEvent != null)
            {
                return KeyEvent.ToString();
            }

            return base.ToString();
        }
    }
}
