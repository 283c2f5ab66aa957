/*
 * Runs a laser module and a temperature module of the first USB kit found, each chosen from its
 * own list and shown in its own panel. OnLoad opens the DAQ and sorts the kit's modules into the
 * two lists; setting a list's index makes SelectModule release the old module's IO and allocate
 * the new one's. Once both slots are filled, each timer tick reads inputs, passes an interlock
 * flag from the temperature module to the laser and writes outputs. Save and Load carry both
 * modules' settings and the tick interval through a DAQConfig file.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using Fenlerio.UsbKit;

namespace UsbKitExample
{
	/// <summary>
	/// The host's part: one laser slot and one temperature slot, each showing the chosen module's
	/// control, an IO cycle on a timer, and .ucf files saved and loaded.
	/// </summary>
	public class KitForm : Form
	{
		private KitEnum Kit = new KitEnum();
		private DAQ Daq = new DAQ();
		private List<DeviceView> Modules = new List<DeviceView>();
		private Timer IoTimer = new Timer();
		private ComboBox LaserCmb, TempCmb;
		private Panel LaserPanel, TempPanel;
		private PictureBox LaserPic, TempPic;
		private Label StatusLbl = new Label();
		/// <summary>
		/// The modules now shown in each slot; they are null until the first selection, and IoCycle
		/// skips every tick while either is null.
		/// </summary>
		private DeviceView Laser, Temp;

		public KitForm()
		{
			Text = "UsbKit example host";
			ClientSize = new Size(2 * DeviceView.CONTROL_WIDTH + 30, DeviceView.CONTROL_HEIGHT + 110);
			LaserCmb = AddSlot(10, out LaserPanel, out LaserPic);
			TempCmb = AddSlot(DeviceView.CONTROL_WIDTH + 20, out TempPanel, out TempPic);
			AddButton("Save...", 10, SaveBtn_Click);
			AddButton("Load...", 95, LoadBtn_Click);
			StatusLbl.SetBounds(180, ClientSize.Height - 30, 800, 20);
			Controls.Add(StatusLbl);
			// A 250 ms cadence, replaced on load by the file's Cadence when that value is
			// positive.
			IoTimer.Interval = 250;
			IoTimer.Tick += delegate { IoCycle(); };
		}

		private ComboBox AddSlot(int X, out Panel Pnl, out PictureBox Pic)
		{
			ComboBox Cmb = new ComboBox();
			Cmb.DropDownStyle = ComboBoxStyle.DropDownList;
			Cmb.SetBounds(X, 10, 300, 21);
			Cmb.SelectedIndexChanged += delegate { SelectModule(Cmb); };
			Pic = new PictureBox();
			Pic.SetBounds(X + 310, 6, 64, 48);
			Pnl = new Panel();
			Pnl.SetBounds(X, 60, DeviceView.CONTROL_WIDTH, DeviceView.CONTROL_HEIGHT);
			Controls.AddRange(new Control[] { Cmb, Pic, Pnl });
			return Cmb;
		}

		private void AddButton(string Text, int X, EventHandler Click)
		{
			Button Btn = new Button();
			Btn.Text = Text;
			Btn.SetBounds(X, ClientSize.Height - 34, 75, 23);
			Btn.Click += Click;
			Controls.Add(Btn);
		}

		protected override void OnLoad(EventArgs e)
		{
			base.OnLoad(e);
			// The installer's part: the folder the sensor profiles live in.
			Directory.CreateDirectory(TempSensor.DefaultSensorFolder);

			List<string> Devices = new List<string>();
			// Devices[0] is read only after the list is known to be non-empty, and only that first
			// kit is opened.
			if (!Kit.GetDeviceList(ref Devices) || Devices.Count == 0 || !Daq.OpenDaq(Devices[0]))
			{
				StatusLbl.Text = "No USB kit found.";
				return;
			}
			if (!Kit.GetModules(ref Modules))
			{
				StatusLbl.Text = "No devices folder beside the program.";
				return;
			}
			foreach (DeviceView Mod in Modules)
			{
				// Any DeviceType other than LaserDriver lands in the temperature list.
				Mod.KitData = Kit;
				(Mod.DeviceType == DeviceViewType.LaserDriver ? LaserCmb : TempCmb).Items.Add(new Choice(Mod));
			}
			StatusLbl.Text = string.Format("{0}: {1} modules", Devices[0], Modules.Count);
			// Setting the index raises SelectedIndexChanged, so SelectModule fills each slot
			// before the timer starts.
			LaserCmb.SelectedIndex = 0;
			TempCmb.SelectedIndex = 0;
			IoTimer.Start();
		}

		/// <summary>Releases the slot's old module and allocates the IO of the new one.</summary>
		private void SelectModule(ComboBox Cmb)
		{
			bool IsLaser = (Cmb == LaserCmb);
			DeviceView Old = IsLaser ? Laser : Temp;
			DeviceView Mod = ((Choice)Cmb.SelectedItem).Module;
			Panel Pnl = IsLaser ? LaserPanel : TempPanel;
			List<LResource> Reqs = new List<LResource>();
			if (Old != null)
			{
				// PreCloseControl and WriteData run while the old module's IO is still allocated,
				// before that IO is released.
				Old.PreCloseControl();
				Daq.WriteData();
				Old.GetIoRequirements(ref Reqs);
				Daq.ReleaseIoResourceList(ref Reqs);
				Pnl.Controls.Clear();
			}
			Mod.GetIoRequirements(ref Reqs);
			if (!Daq.AllocateIoResourceList(ref Reqs, Mod.DeviceType))
			{
				// A failed allocation only sets the status text; the module is still initialized
				// and shown.
				StatusLbl.Text = "Unable to allocate the IO of " + Mod.DisplayName;
			}
			Mod.PostAllocInit();
			Pnl.Controls.Add(Mod.GetControl());
			Image Img;
			(IsLaser ? LaserPic : TempPic).Image = Mod.GetProductImage(out Img, ImageTypeEnum.ImageThumbnail) ? Img : null;
			if (IsLaser) Laser = Mod; else Temp = Mod;
		}

		/// <summary>Inputs in, the temperature controller's interlock handed to the laser, outputs out.</summary>
		private void IoCycle()
		{
			if (Laser == null || Temp == null) return;
			Daq.ReadData();
			// Starts false each cycle; Temp runs first, so whatever it sets is what Laser
			// receives, and Laser's result goes to the kit.
			bool Interlock = false;
			Temp.StartIO(ref Interlock);
			Laser.StartIO(ref Interlock);
			Daq.SetInterlockState(Interlock);
			Daq.WriteData();
		}

		private bool SaveConfig(string FileName)
		{
			DAQConfig Cfg = new DAQConfig();
			Cfg.ConfigFileName = FileName;
			Cfg.Description = Text;
			Cfg.Cadence = IoTimer.Interval;
			foreach (DeviceView Mod in new DeviceView[] { Laser, Temp })
			{
				XmlElement Elt;
				if (Mod.GetConfigDocument(out Elt)) Cfg.Modules[Mod.DeviceClass] = Elt;
			}
			return Cfg.Save();
		}

		/// <summary>Puts each slot on the module the file names and hands it its settings.</summary>
		private bool LoadConfig(string FileName)
		{
			DAQConfig Cfg = new DAQConfig();
			Cfg.ConfigFileName = FileName;
			if (!Cfg.Load()) return false;
			// A missing or zero cadence keeps the current interval.
			if (Cfg.Cadence > 0) IoTimer.Interval = Cfg.Cadence;
			bool Ok = true;
			foreach (ComboBox Cmb in new ComboBox[] { LaserCmb, TempCmb })
			{
				// The first item whose DeviceClass the file names is selected, which runs
				// SelectModule before that module's settings are validated and applied.
				foreach (Choice Ch in Cmb.Items)
				{
					if (!Cfg.Modules.ContainsKey(Ch.Module.DeviceClass)) continue;
					Cmb.SelectedItem = Ch;
					// Apply runs only after validation passes; one failing slot makes the whole
					// load report failure, while a slot the file doesn't name keeps its module.
					Ok &= Ch.Module.ValidateConfig(Cfg.Modules[Ch.Module.DeviceClass]) && Ch.Module.ApplyValidatedConfig();
					break;
				}
			}
			return Ok;
		}

		private void SaveBtn_Click(object sender, EventArgs e)
		{
			SaveFileDialog Dlg = new SaveFileDialog();
			// If FileExtension were .ucf, the filter would read 'description (*.ucf)|*.ucf'.
			Dlg.Filter = string.Format("{0} (*{1})|*{1}", new DAQConfig().FileDescription, new DAQConfig().FileExtension);
			if (Dlg.ShowDialog(this) == DialogResult.OK)
				StatusLbl.Text = SaveConfig(Dlg.FileName) ? "Saved " + Dlg.FileName : "Unable to save " + Dlg.FileName;
		}

		private void LoadBtn_Click(object sender, EventArgs e)
		{
			OpenFileDialog Dlg = new OpenFileDialog();
			Dlg.Filter = string.Format("{0} (*{1})|*{1}", new DAQConfig().FileDescription, new DAQConfig().FileExtension);
			if (Dlg.ShowDialog(this) == DialogResult.OK)
				StatusLbl.Text = LoadConfig(Dlg.FileName) ? "Loaded " + Dlg.FileName : "Unable to load " + Dlg.FileName;
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			// Stopping the timer first keeps a tick from running while the modules close and the
			// DAQ shuts down.
			IoTimer.Stop();
			if (Laser != null) Laser.PreCloseControl();
			if (Temp != null) Temp.PreCloseControl();
			Daq.WriteData();
			Daq.CloseDaq();
			base.OnFormClosing(e);
		}

		private class Choice
		{
			public readonly DeviceView Module;
			public Choice(DeviceView Mod) { Module = Mod; }
			public override string ToString() { return Module.DisplayName + " - " + Module.Description; }
		}
	}
}
