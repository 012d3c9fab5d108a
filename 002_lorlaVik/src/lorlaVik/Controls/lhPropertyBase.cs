using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
	public class lhPropertyBase : UserControl, INotifyPropertyChanged
	{
		public TextBox TB  = new TextBox();
		public Label BTN = new Label();
		public Label lbTitle = new Label();
		public Grid GR = null;
		public string kpath{get;set;}
		public string kname { get; set; }
		public string OldKpath { get; set; }
		public string defaultValue { get; set; }
		public System.Windows.Forms.Timer TimerUpdate = new System.Windows.Forms.Timer();
		/// <summary>
		/// Debounce: each text change restarts the timer, so ev first fires once miliseconds (500
		/// by default) pass without typing. The Windows Forms timer keeps ticking each interval
		/// until something stops it.
		/// </summary>
		public void AssyncTimerUpdate(EventHandler ev, int miliseconds = 500)
		{
			TimerUpdate = new System.Windows.Forms.Timer();
			TimerUpdate.Interval = miliseconds;
			TimerUpdate.Tick += ev;
			TB.TextChanged += (s1, e1) =>
			{
				TimerUpdate.Stop();
				TimerUpdate.Start();
			};
		}
		public void UpdateKpath(string newkpath, object def = null)
		{
			var kname_ = Name;
			// An explicit def is used as the fallback, otherwise defaultValue. If both the stored
			// value and def are null, an exception is thrown.
			var obj = Regs.Get(newkpath, kname_, def == null ? defaultValue : def, RegTFType.YesNo);
			if (obj == null && def == null)
				throw new Exception("Default value for Kpath: " + newkpath + " Kname: " + kname_ + " must not be Null");
			var vl = obj.ToString();
			DarkCombobox d = this as DarkCombobox;
			if (d != null)
			{
				// Kpath is blanked while the text is set, so the change handlers don't write the
				// loaded value straight back, then it is restored.
				d.kpath = "";
				d.CBList.Text = vl;
				d.kpath = newkpath;
			}
			else
			{
				TextBoxWithGetDist t = this as TextBoxWithGetDist;
				if (t != null)
				{
					t.kpath = "";
					t.TB.Text = vl;
					t.kpath = newkpath;
				}
			}
		}
		private string mvalue = "";
		public string Value
		{
			get 
			{
				return mvalue;
			}
			set
			{
				SetField(ref mvalue, value);
			}
		}
		public event PropertyChangedEventHandler PropertyChanged;
		public void OnPropertyChanged(string propertyName)
		{
			PropertyChangedEventHandler handler = PropertyChanged;
			if (handler != null)
			{
				handler(this, new PropertyChangedEventArgs(propertyName));
			}
		}
		/// <summary>
		/// Notifies only on a real change. It returns true when the field was updated, and the
		/// caller's member name is used as the property name.
		/// </summary>
		protected bool SetField<T>(ref T field, T value, [System.Runtime.CompilerServices.CallerMemberName] string propertyName = "")
		{
			if (EqualityComparer<T>.Default.Equals(field, value)) return false;
			field = value;
			OnPropertyChanged(propertyName);
			return true;
		}
	}
}
