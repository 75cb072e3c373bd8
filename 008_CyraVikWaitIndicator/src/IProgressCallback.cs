/*
 * Contract for reporting progress text, a value against a maximum and an indeterminate flag, with
 * change notifications for data binding.
 */
using System.Threading.Tasks;
using System.ComponentModel;

namespace CyraVik.WaitIndicator
{
    public interface IProgressCallback : INotifyPropertyChanged
    {   
        int Value { get; set; }

        int Max { get; set; }

        string Text { get; set; }

        bool IsIndeterminate { get; set; }

        Task UpdateAsync(string text, int value);

        void Update(string text, int value);

        void Close();
    }
}
