using System.ComponentModel;

namespace DORVOLIO.Models.Dto;

/// <summary>
/// Base of the table classes: tells bound views which property changed.
/// </summary>
public class DataTableBase : INotifyPropertyChanged
{
	public event PropertyChangedEventHandler PropertyChanged;

	protected void OnPropertyChanged(string name)
	{
		PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
	}
}
