/*
 * Edits and displays the settings of a laser diode driver module held in ParentModule, through
 * text boxes, radio buttons, check boxes and a trackbar. Trimpot and setpoint changes all pass
 * through UIUpdateTrimpot and UIUpdateSetpoint, which take an InputUpdateSource saying how the
 * value arrived and decide what to validate, which controls to refresh and when to write to the
 * module. On Load, ApplyConfig pushes a default config into the controls, and UpdateMonitors
 * refreshes the read-only monitor fields from the module. ParentModule must be assigned before
 * Load fires, because ApplyConfig and nearly every property read through it. Typed entries commit
 * on Enter or Return, where a stored KeyDown argument is checked by the following KeyPress
 * handler, or when focus leaves the box.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace Fenlerio.UsbKit{
/// <summary>
/// Holds little state of its own: trimpot, setpoint, mode, range and flags are read back from
/// ParentModule each time they are needed.
/// </summary>
public class PLD12K5CHCtl:System.Windows.Forms.UserControl{
	#region Variables, Enumerations and Such

	/// <summary>
	/// Every property and handler reads and writes through this reference, so it must be set before
	/// the control is shown.
	/// </summary>
	public PLD12K5CH ParentModule;
	/// <summary>
	/// PDXFER_MIN and PDXFER_MAX bound the transfer function entry in both the Enter and the
	/// focus-leave paths; PMonPower also multiplies by PDXFER_MAX.
	/// </summary>
	public const double PDXFER_MIN=0.001;
	public const double PDXFER_MAX=1000;
	
	//some flags necessary to prevent feedback between eventhandlers
	private bool IgnoreEvents;	//set to supress all events
	
	//Enumerations
	private enum InputUpdateSource{
		/// <summary>
		/// Trackbar drag: refreshes the setpoint text and module but leaves the trackbar alone so
		/// it is not repositioned under the user.
		/// </summary>
		UpdateFromSlider,
		/// <summary>
		/// Typed entry: range-checked, with a message box and restored text on rejection.
		/// </summary>
		UpdateFromInput,
		/// <summary>
		/// Forced update: the setpoint is clamped into range instead of rejected, and the trimpot
		/// is sent through the typed-entry checks.
		/// </summary>
		UpdateFromConfig,
		/// <summary>
		/// Feedback mode changed: the trimpot is committed without range checks and the setpoint is
		/// reset to its lowest allowed value.
		/// </summary>
		UpdateFromMode,
		/// <summary>
		/// Photodiode range changed: acted on only in power mode; in current mode both update
		/// methods return at once.
		/// </summary>
		UpdateFromRange
	}
	
	#endregion
	
	#region User Form Code

	#region USER UTILITY FUNCTIONS

	/// <summary>
	/// Parses with double.TryParse in the current culture and checks min and max inclusively; num
	/// is written only on success, so the caller's value survives a failure. Example: "0.5" with
	/// 0..1 returns true and sets num to 0.5, "1.5" returns false.
	/// </summary>
	private bool IsInputNumeric(TextBox Sender,double min,double max,ref double num){
		double d;

		if(!double.TryParse(Sender.Text,out d)){
			return false;
		}
		
		if(d<min){return false;}
		if(d>max){return false;}
		num=d;
		return true;
	}
    
	/// <summary>
	/// ke is the KeyEventArgs saved by the matching KeyDown handler, which fires before KeyPress,
	/// because KeyPressEventArgs carries no KeyCode. Enter with valid text stores it in buffer and
	/// returns true; Enter with bad text, or Escape, rewrites the box from buffer, which callers
	/// preload with the module's current value.
	/// </summary>
	private bool DoWeAccept(TextBox sender,KeyPressEventArgs kpe,KeyEventArgs ke,double min,double max,ref double buffer){
		double d=0;
		bool Accept=false;
		bool RejectAll=false;
		
		//interrupt the keystroke before it gets to the textbox
		kpe.Handled=true;
		
		if(ke.KeyCode==Keys.Enter||ke.KeyCode==Keys.Return){
			if(IsInputNumeric(sender,min,max,ref d)){
				buffer=d;
				Accept=true;
			}else{
				RejectAll=true;
			}
		}else if(ke.KeyCode==Keys.Escape){
			RejectAll=true;
		}else{
			//let the keystroke pass to the textbox.
			kpe.Handled=false;
		}
		
		if(RejectAll){
			sender.Text=buffer.ToString();
		}
		
		return Accept;
	}
	#endregion
	
	//Control global configuration
	#region LOCAL CONFIGURATION
	
	private double Setpoint{
		// Read from the module on every use, so it reflects whatever the last update path
		// committed.
		get{
			return ParentModule.Setpoint;
		}
	}
	
	public PLD12K5CHCtl(){
		//
		// The InitializeComponent() call is required for Windows Forms designer support.
		//
		InitializeComponent();
		
		IgnoreEvents=false;
		bIgnoreSlider=false;
	}
	
	/// <summary>
	/// Radio assignments fire their CheckedChanged handlers only when the state changes, and those
	/// handlers reset the trimpot and setpoint, so the explicit trimpot and setpoint updates come
	/// afterwards to leave the config values in place. The transfer function text is taken from
	/// ParentModule, not from Config.
	/// </summary>
	public void ApplyConfig(PLD12K5CHConfig Config){
		//transfer function, range and feedback options
		PDXferTxt.Text=ParentModule.PDTransferFunction.ToString();
		if(Config.PDRange==PLD12K5CHPDRange.PDRange500uA){
			PDRngLowRad.Checked=true;
		}else{
			PDRngHighRad.Checked=true;
		}
		if(Config.Feedback==LaserFeedbackModeEnum.LaserModeCurrent){
			CCRad.Checked=true;
		}else{
			CPRad.Checked=true;
		}

		//force forced updates for setpoints and the trimpot/slider
		UIUpdateTrimpot(Config.Trimpot,InputUpdateSource.UpdateFromConfig);
		UIUpdateSetpoint(Config.Setpoint,InputUpdateSource.UpdateFromConfig);

		// CheckedChanged fires only on a change, so the box is flipped twice to make
		// PowerChk_CheckedChanged run and redraw the power fields whatever the previous state.
		if(ParentModule.ComputePower){
			//turn the power computation off then on to redisplay
			PowerChk.Checked=false;
			PowerChk.Checked=true;
		}else{
			//turn the power check back on then off to redisplay
			PowerChk.Checked=true;
			PowerChk.Checked=false;
		}

		if(ParentModule.IgnoreTempLimit){
			InterlockNoRad.Checked=true;
		}else{
			InterlockYesRad.Checked=true;
		}

		//toggle the enable check to redisplay
		if(Config.Enable){
			EnableChk.Checked=false;
			EnableChk.Checked=true;
		}else{
			EnableChk.Checked=true;
			EnableChk.Checked=false;
		}
		
		UpdateMonitors();
	}

	public void UpdateMonitors(){
		// When the temperature interlock is honoured and tripped, unchecking the box runs its
		// handler, which clears the module's Enable.
		if(!ParentModule.IgnoreTempLimit && ParentModule.Interlock && EnableChk.Checked){
			EnableChk.Checked=false;
		}

		IMonTxt.Text=ParentModule.IMon.ToString("N");
		PMonTxt.Text=ParentModule.PMon.ToString("N");
		LMonTxt.Text=ParentModule.LMon.ToString("N");

		// The status label is rewritten only when its colour must change, so repeated polling does
		// not reset it each call.
		if(ParentModule.LimitStatus){
			if(LStat.ForeColor!=Color.Red){
				LStat.ForeColor=Color.Red;
				LStat.Text="Triggered";
			}
		}else if(LStat.ForeColor!=Color.ForestGreen){
			LStat.ForeColor=Color.ForestGreen;
			LStat.Text="OK";
		}

		// Setpoint and trimpot power are refreshed only in power mode, matching the fields
		// UIUpdatePowerDisplay shows.
		if(ParentModule.ComputePower){
			PMonPwrTxt.Text=ParentModule.CurrentToPower(ParentModule.PMon).ToString();
			if(FBMode==LaserFeedbackModeEnum.LaserModePower){
				SetPwrTxt.Text=ParentModule.CurrentToPower(Setpoint).ToString();
				TrimpotPwrTxt.Text=ParentModule.CurrentToPower(Trimpot).ToString();
			}
		}
	}

	private void InterlockYesRad_CheckedChanged(object sender, System.EventArgs e) {
		if(!IgnoreEvents){
			ParentModule.IgnoreTempLimit=false;
		}
	}

	private void InterlockNoRad_CheckedChanged(object sender, System.EventArgs e) {
		if(!IgnoreEvents){
			ParentModule.IgnoreTempLimit=true;
		}
	}

	public bool EnableOutput{
		//handles the enable bit
		get{
			return ParentModule.Enable;
		}
		set{
			ParentModule.Enable=value;
		}
	}
	#endregion
	
	//feedback mode configuration
	#region FEEDBACK MODE CONFIGURATION
	public LaserFeedbackModeEnum FBMode{
		//used to select which mode the laser should run in.  Constant current or constant power
		get{
			return ParentModule.FeedbackMode;
		}
		// The module write is skipped while IgnoreEvents is set, but labels and units are always
		// refreshed. Checking a radio that is already checked raises no event, so calls from the
		// radio handlers do not recurse.
		set{
			if(!IgnoreEvents){
				ParentModule.FeedbackMode=value;
			}
			string Units="";
			if(value==LaserFeedbackModeEnum.LaserModeCurrent){
				CCRad.Checked=true;
				SetTrimpotLbl.Text="LD Setpoint Trimpot:";
				SetLbl.Text="LD Set:";
				Units="A";
			}else{
				CPRad.Checked=true;
				SetTrimpotLbl.Text="PD Setpoint Trimpot:";
				SetLbl.Text="PD Set:";
				Units="µA";
			}

			SetMaxLbl.Text=ParentModule.MaxSetpoint.ToString()+" "+Units;
			SetUnits.Text=Units;
			SetTrimpotUnits.Text=Units;

			UIUpdatePowerDisplay();
		}
	}
	
	/// <summary>
	/// The raw trimpot is read before FBMode changes because UIGetTrimpotRaw converts with the
	/// current mode; converting it back after the switch keeps the same hardware setting in the new
	/// units. Output is disabled first, and the setpoint of 0 is clamped up to the trimpot.
	/// </summary>
	private void CCRad_CheckedChanged(object sender, System.EventArgs e) {
		if(CCRad.Checked){
			double rawT=UIGetTrimpotRaw();
			EnableChk.Checked=false;
			FBMode=LaserFeedbackModeEnum.LaserModeCurrent;
			UIUpdateTrimpot(UIGetTrimpotFromRaw(rawT),InputUpdateSource.UpdateFromMode);
			UIUpdateSetpoint(0,InputUpdateSource.UpdateFromMode);
		}
	}
	private void CPRad_CheckedChanged(object sender, System.EventArgs e) {
		if(CPRad.Checked){
			double rawT=UIGetTrimpotRaw();
			EnableChk.Checked=false;
			FBMode=LaserFeedbackModeEnum.LaserModePower;
			UIUpdateTrimpot(UIGetTrimpotFromRaw(rawT),InputUpdateSource.UpdateFromMode);
			UIUpdateSetpoint(0,InputUpdateSource.UpdateFromMode);
		}
	}

	/// <summary>
	/// Trimpot and setpoint power need both power mode and PowerChk; the photodiode monitor power
	/// needs only PowerChk.
	/// </summary>
	private void UIUpdatePowerDisplay(){
		bool Enabled=((FBMode==LaserFeedbackModeEnum.LaserModePower) && PowerChk.Checked);
		TrimpotPwrLbl.Visible=Enabled;
		TrimpotPwrTxt.Visible=Enabled;
		TrimpotPwrUnits.Visible=Enabled;
		SetPwrLbl.Visible=Enabled;
		SetPwrTxt.Visible=Enabled;
		SetPwrUnits.Visible=Enabled;
		PMonPwrLbl.Visible=PowerChk.Checked;
		PMonPwrTxt.Visible=PowerChk.Checked;
		PMonPwrUnits.Visible=PowerChk.Checked;
	}
	
	public PLD12K5CHPDRange PDRange{
		get{
			return ParentModule.PDRange;
		}
		set{
			ParentModule.PDRange=value;
		}
	}

	private void UIUpdatePDRange(PLD12K5CHPDRange Rng,InputUpdateSource Reason){
		switch(Reason){
			case InputUpdateSource.UpdateFromInput:
			case InputUpdateSource.UpdateFromConfig:
				break;
		}
	}
	/// <summary>
	/// Uses the same raw-preserving order as the mode handlers; in current mode the Range updates
	/// return early, so only the module's range changes.
	/// </summary>
	private void PDRngHighRad_CheckedChanged(object sender, System.EventArgs e) {
		if(PDRngHighRad.Checked){
			double rawT=UIGetTrimpotRaw();
			PDRange=PLD12K5CHPDRange.PDRange5mA;
			UIUpdateTrimpot(UIGetTrimpotFromRaw(rawT),InputUpdateSource.UpdateFromRange);
			UIUpdateSetpoint(0,InputUpdateSource.UpdateFromRange);
		}
	}
	private void PDRngLowRad_CheckedChanged(object sender, System.EventArgs e) {
		if(PDRngLowRad.Checked){
			double rawT=UIGetTrimpotRaw();
			PDRange=PLD12K5CHPDRange.PDRange500uA;
			UIUpdateTrimpot(UIGetTrimpotFromRaw(rawT),InputUpdateSource.UpdateFromRange);
			UIUpdateSetpoint(0,InputUpdateSource.UpdateFromRange);
		}
	}

	/// <summary>
	/// Converts the trimpot to a raw value with the converter for the current feedback mode;
	/// UIGetTrimpotFromRaw is its inverse.
	/// </summary>
	private double UIGetTrimpotRaw(){
		if(FBMode==LaserFeedbackModeEnum.LaserModeCurrent){
			return ParentModule.CurrentToRawSet(Trimpot);
		}else{
			return ParentModule.PowerToRaw(Trimpot,PDRange);
		}
	}
	
	private double UIGetTrimpotFromRaw(double Raw){
		if(FBMode==LaserFeedbackModeEnum.LaserModeCurrent){
			return ParentModule.RawSetToCurrent(Raw);
		}else{
			return ParentModule.RawToPower(Raw,PDRange);
		}
	}
	
	/// <summary>
	/// NewVal is rounded to three decimals before any branch, so 1.23456 is committed and shown as
	/// 1.235. Config goes through Input, which checks 0..MaxSetpoint and then commits through Mode.
	/// </summary>
	private void UIUpdateTrimpot(double NewVal,InputUpdateSource Reason){
		bool PowerEnabled=((FBMode==LaserFeedbackModeEnum.LaserModePower) && PowerChk.Checked);
		NewVal=Math.Round(NewVal,3);
		string NewValStr=NewVal.ToString("N3");
		string SetTrimpotStr=Trimpot.ToString("N3");
		string PowerStr=Math.Round(ParentModule.CurrentToPower(NewVal),3).ToString("N3");
		string TrimpotPwrStr=ParentModule.CurrentToPower(Trimpot).ToString("N3");
		string Units=(FBMode==LaserFeedbackModeEnum.LaserModePower)?"µA":"A";
		
		switch(Reason){
			case InputUpdateSource.UpdateFromConfig:
				UIUpdateTrimpot(NewVal,InputUpdateSource.UpdateFromInput);
				break;
			case InputUpdateSource.UpdateFromInput:
				// On rejection the box is restored from the module's trimpot and nothing is
				// written.
				if(NewVal>ParentModule.MaxSetpoint || NewVal<0){
					string msg=string.Format("The trimpot input must be between 0 and {0}.",ParentModule.MaxSetpoint);
					MessageBox.Show(this,msg,"Trimpot Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
					SetTrimpotTxt.Text=SetTrimpotStr;
					return;
				}
				UIUpdateTrimpot(NewVal,InputUpdateSource.UpdateFromMode);
				// Re-clamps the current setpoint, since it must stay at or above the new trimpot.
				UIUpdateSetpoint(Setpoint,InputUpdateSource.UpdateFromConfig);
				break;
			case InputUpdateSource.UpdateFromMode:
				if(PowerEnabled){
					TrimpotPwrTxt.Text=PowerStr;
				}
				SetTrimpotTxt.Text=NewValStr;
				SetMinLbl.Text=NewValStr+" "+Units;
				ParentModule.Trimpot=NewVal;
				break;
			case InputUpdateSource.UpdateFromRange:
				if(FBMode==LaserFeedbackModeEnum.LaserModeCurrent){return;}
				UIUpdateTrimpot(NewVal,InputUpdateSource.UpdateFromMode);
				break;
		}
	}
	
	public double Trimpot{
		get{
			return ParentModule.Trimpot;
		}
	}
	
	/// <summary>
	/// Starting the buffer at the module's trimpot means Escape or a bad Enter puts the stored
	/// value back in the box.
	/// </summary>
	private void SetTrimpotTxt_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e) {
		//when the user presses a key while in one of the setting boxes and that key is 
		//enter or return, we set the setting and force a new update to propogate the change
		double d=ParentModule.Trimpot;
		bool OK=DoWeAccept(((TextBox)sender),e,TrimpotKeys,0,ParentModule.MaxSetpoint,ref d);
		if(OK){
			UIUpdateTrimpot(d,InputUpdateSource.UpdateFromInput);
		}
	}
	
	/// <summary>
	/// Holds the last KeyDown arguments for the following KeyPress; it stays null until a key has
	/// gone down in this box.
	/// </summary>
	KeyEventArgs TrimpotKeys=null;
	private void SetTrimpotTxt_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e) {
		TrimpotKeys=e;
	}
	
	/// <summary>
	/// A bad entry pulls focus back and restores the text; a valid one takes the same path as
	/// Enter.
	/// </summary>
	private void SetTrimpotTxt_Leave(object sender, System.EventArgs e) {
		//validate and apply the entry when the focus leaves the control
		double d=0;
		bool OK=IsInputNumeric(((TextBox)sender),0,ParentModule.MaxSetpoint,ref d);
		if(!OK){
			SetTrimpotTxt.Focus();
			SetTrimpotTxt.Text=Trimpot.ToString();
		}else{
			UIUpdateTrimpot(d,InputUpdateSource.UpdateFromInput);
		}
	}
	
	//functions for setting the transfer function.
	//Remeber to switch the getters and setters if you add another laser device
	private void PDXferTxt_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e) {
		//when the user presses a key while in one of the setting boxes and that key is 
		//enter or return, we set the setting and force a new update to propogate the change
		double d=ParentModule.PDTransferFunction;
		// An accepted value is written straight to the module without refreshing any other
		// control.
		bool OK=DoWeAccept(((TextBox)sender),e,PDXferKeys,PDXFER_MIN,PDXFER_MAX,ref d);
		if(OK){
			ParentModule.PDTransferFunction=d;
		}
	}
	
	KeyEventArgs PDXferKeys=null;
	private void PDXferTxt_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e) {
		PDXferKeys=e;
	}
	
	
	private void PDXferTxt_Leave(object sender, System.EventArgs e) {
		//validate and apply the entry when the focus leaves the control
		double d=0;
		bool OK=IsInputNumeric(((TextBox)sender),PDXFER_MIN,PDXFER_MAX,ref d);
		if(!OK){
			PDXferTxt.Focus();
			PDXferTxt.Text=ParentModule.PDTransferFunction.ToString();
		}else{
			ParentModule.PDTransferFunction=d;
		}
	}
	#endregion
	//laser setpoint configuration
	#region SETPOINT CONFIGURATION
	bool bIgnoreSlider;
	/// <summary>
	/// Set is rounded to three decimals first. Config clamps into [Trimpot, MaxSetpoint]: with
	/// trimpot 0.5 and maximum 2, a Set of 0 becomes 0.5 and a Set of 3 becomes 2.
	/// </summary>
	private void UIUpdateSetpoint(double Set,InputUpdateSource Reason){
		Set=Math.Round(Set,3);
		string SetStr=Set.ToString("N3");
		string SetpointStr=Setpoint.ToString("N3");
		string PowerStr=Math.Round(ParentModule.CurrentToPower(Set),3).ToString("N3");
		string PowerStr2=Math.Round(ParentModule.CurrentToPower(Setpoint),3).ToString("N3");
		string Units=(FBMode==LaserFeedbackModeEnum.LaserModePower)?"µA":"A";
		bool PowerEnabled=((FBMode==LaserFeedbackModeEnum.LaserModePower) && PowerChk.Checked);
		switch(Reason){
			case InputUpdateSource.UpdateFromSlider:
				//update everything except for the slider
				SetTxt.Text=SetStr;
				if(PowerEnabled){SetPwrTxt.Text=PowerStr;}
				ParentModule.Setpoint=Set;
				break;
			case InputUpdateSource.UpdateFromInput:
				// Too low snaps to the trimpot through the Config path; too high restores the
				// previous text and writes nothing.
				if(Set<Trimpot){
					MessageBox.Show(this,"The set point value cannot be below the entered trimpot value.","Setpoint Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
					UIUpdateSetpoint(Trimpot,InputUpdateSource.UpdateFromConfig);
					return;
				}else if(Set>ParentModule.MaxSetpoint){
					string msg=string.Format("The set point value cannot exceed {0} {1}.",ParentModule.MaxSetpoint,Units);
					MessageBox.Show(this,msg,"Setpoint Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
					SetTxt.Text=SetpointStr;
					return;
				}
				if(PowerEnabled){
					SetPwrTxt.Text=PowerStr;
				}
				SetTxt.Text=SetStr;
				UIUpdateSlider(Set);
				ParentModule.Setpoint=Set;
				break;
			case InputUpdateSource.UpdateFromConfig:
				Set=Math.Min(Math.Max(Set,Trimpot),ParentModule.MaxSetpoint);
				UIUpdateSlider(Set);
				SetTxt.Text=Math.Round(Set,3).ToString("N3");
				if(PowerEnabled){
					SetPwrTxt.Text=Math.Round(ParentModule.CurrentToPower(Set),3).ToString("N3");
				}
				ParentModule.Setpoint=Set;
				break;
			case InputUpdateSource.UpdateFromMode:
				// Passing 0 through Config resets the setpoint to the trimpot, its lowest allowed
				// value.
				UIUpdateSetpoint(0,InputUpdateSource.UpdateFromConfig);
				break;
			case InputUpdateSource.UpdateFromRange:
				if(FBMode==LaserFeedbackModeEnum.LaserModeCurrent){return;}
				// The maximum label is redrawn before clamping so it matches the range now
				// selected.
				SetMaxLbl.Text=ParentModule.MaxSetpoint.ToString()+" " +Units;
				UIUpdateSetpoint(0,InputUpdateSource.UpdateFromConfig);
				break;
		}
	}
	/// <summary>
	/// Maps Value from [Trimpot, MaxSetpoint] onto 0..SetBar.Maximum, truncating. Example: trimpot
	/// 0.5, maximum 2.5, value 1.0 gives 0.25, so position 25 of 100. With no span the bar is
	/// disabled and keeps its position.
	/// </summary>
	private void UIUpdateSlider(double Value){
		bIgnoreSlider=true;
		double SpanMax=ParentModule.MaxSetpoint-Trimpot;
		if(SpanMax<=0){
			SetBar.Enabled=false;
			return;
		}else{
			if(!SetBar.Enabled){SetBar.Enabled=true;}
		}
		double Dec=(Value-Trimpot)/SpanMax;
		SetBar.Value=(int)(Dec*SetBar.Maximum);
		bIgnoreSlider=false;
	}
	
	/// <summary>
	/// The lower bound passed is the trimpot, so values below it are rejected at entry.
	/// </summary>
	private void SetTxt_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e) {
		//when the user presses a key while in one of the setting boxes and that key is 
		//enter or return, we set the setting and force a new update to propogate the change
		double d=Setpoint;
		bool OK=DoWeAccept(((TextBox)sender),e,SetKeys,ParentModule.Trimpot,ParentModule.MaxSetpoint,ref d);
		if(OK){
			UIUpdateSetpoint(d,InputUpdateSource.UpdateFromInput);
		}
	}
	
	KeyEventArgs SetKeys=null;
	private void SetTxt_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e) {
		SetKeys=e;
	}
	
	private void SetTxt_Leave(object sender, System.EventArgs e) {
		//validate and apply the entry when the focus leaves the control
		double d=0;
		bool OK=IsInputNumeric(((TextBox)sender),ParentModule.Trimpot,ParentModule.MaxSetpoint,ref d);
		if(!OK){
			SetTxt.Focus();
			SetTxt.Text=Setpoint.ToString("N3");
		}else{
			UIUpdateSetpoint(d,InputUpdateSource.UpdateFromInput);
		}
	}
	
	/// <summary>
	/// Inverse of UIUpdateSlider: position 25 of 100 with span 2 and trimpot 0.5 gives 1.0. The
	/// result lies inside the allowed range, so the Slider path skips validation.
	/// </summary>
	private void SetBar_Scroll(object sender, System.EventArgs e) {
		if(bIgnoreSlider){return;}
		double SpanMax=ParentModule.MaxSetpoint-Trimpot;
		double SpanNum=(SpanMax*SetBar.Value)/(SetBar.Maximum);
		double Value=SpanNum+Trimpot;
		UIUpdateSetpoint(Value,InputUpdateSource.UpdateFromSlider);
	}
	#endregion
	
	#region MISCELLANEOUS
	/// <summary>
	/// Unchecking inside the handler re-enters it with Checked false, which writes ComputePower
	/// false and hides the power fields before the message appears.
	/// </summary>
	private void PowerChk_CheckedChanged(object sender, System.EventArgs e) {
		if(PowerChk.Checked && ParentModule.PDTransferFunction<=0){
			PowerChk.Checked=false;
			PDXferTxt.Focus();
			MessageBox.Show("Please specify a PD transfer function greater than 0.0 A/W before enabling power conversion.","Input Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
			return;
		}
		ParentModule.ComputePower=PowerChk.Checked;
		UIUpdatePowerDisplay();
	}
	private double PMonPower{
		get{
			// Product of transfer function, photodiode monitor and PDXFER_MAX; for example 0.5, 2
			// and 1000 give 1000.
			return ParentModule.PDTransferFunction*ParentModule.PMon*PDXFER_MAX;
		}
	}

	private void PLD12K5CHCtl_Load(object sender, System.EventArgs e) {
		// Defaults come from whatever a new PLD12K5CHConfig holds.
		ApplyConfig(new PLD12K5CHConfig());
	}

	private void EnableChk_CheckedChanged(object sender, System.EventArgs e) {
		// The only place the checkbox state reaches the module's Enable.
		EnableOutput=EnableChk.Checked;
	}
	#endregion
	
	#region WINFORMS CODE BEYOND HERE BABY DONT CARE

	/// <summary>
	/// Designer variable used to keep track of non-visual components.
	/// </summary>
	private System.ComponentModel.IContainer components;
	private System.Windows.Forms.GroupBox MonitorsGrp;
	private System.Windows.Forms.TextBox PMonTxt;
	private System.Windows.Forms.TextBox IMonTxt;
	private System.Windows.Forms.Label PMonLbl;
	private System.Windows.Forms.Label IMonLbl;
	private System.Windows.Forms.Label PMonUnits;
	private System.Windows.Forms.Label IMonUnits;
	private System.Windows.Forms.GroupBox ControlGrp;
	/// <summary>
	/// The designer sets Maximum to 100, the scale the slider mapping multiplies and divides by.
	/// </summary>
	private System.Windows.Forms.TrackBar SetBar;
	private System.Windows.Forms.Label SetMinLbl;
	private System.Windows.Forms.Label SetMaxLbl;
	private System.Windows.Forms.GroupBox HardwareSettingsGrp;
	private System.Windows.Forms.Label PDXferUnits;
	private System.Windows.Forms.Label PDXferLbl;
	private System.Windows.Forms.GroupBox PDRangeGrp;
	private System.Windows.Forms.RadioButton PDRngLowRad;
	private System.Windows.Forms.RadioButton PDRngHighRad;
	private System.Windows.Forms.GroupBox OptionalInputGrp;
	private System.Windows.Forms.GroupBox FBModeGrp;
	private System.Windows.Forms.RadioButton CPRad;
	private System.Windows.Forms.RadioButton CCRad;
	private System.Windows.Forms.TextBox PDXferTxt;
	private System.Windows.Forms.TextBox SetTrimpotTxt;
	private System.Windows.Forms.Label SetTrimpotLbl;
	private System.Windows.Forms.Label SetTrimpotUnits;
	private System.Windows.Forms.RadioButton InterlockNoRad;
	private System.Windows.Forms.RadioButton InterlockYesRad;
	private System.Windows.Forms.Label InterlockLbl;
	private System.Windows.Forms.TextBox LMonTxt;
	private System.Windows.Forms.Label LMonLbl;
	private System.Windows.Forms.Label LMonUnits;
	private System.Windows.Forms.Label LStatLbl;
	private System.Windows.Forms.GroupBox BehaviorGrp;
	private System.Windows.Forms.TextBox SetTxt;
	private System.Windows.Forms.Label SetLbl;
	private System.Windows.Forms.TextBox SetPwrTxt;
	private System.Windows.Forms.Label SetPwrLbl;
	private System.Windows.Forms.Label SetUnits;
	private System.Windows.Forms.Label TrimpotPwrUnits;
	private System.Windows.Forms.TextBox TrimpotPwrTxt;
	private System.Windows.Forms.Label TrimpotPwrLbl;
	private System.Windows.Forms.CheckBox PowerChk;
	private System.Windows.Forms.CheckBox OptionEnableChk;
	private System.Windows.Forms.Label SetPwrUnits;
	private System.Windows.Forms.Label LStat;
	private System.Windows.Forms.TextBox PMonPwrTxt;
	private System.Windows.Forms.Label PMonPwrUnits;
	private System.Windows.Forms.Label PMonPwrLbl;
	private System.Windows.Forms.CheckBox EnableChk;

	/// <summary>
	/// Clean up any resources being used.
	/// </summary>
	protected override void Dispose(bool disposing){
		// Designer components are disposed only when called with disposing true, not from a
		// finalizer.
		if(disposing) {
			if (components != null) {
				components.Dispose();
			}
		}
		base.Dispose(disposing);
	}

	#region Windows Form Designer generated code
	/// <summary>
	/// Required method for Designer support - do not modify
	/// the contents of this method with the code editor.
	/// </summary>
	private void InitializeComponent() {
		this.MonitorsGrp = new System.Windows.Forms.GroupBox();
		this.PMonPwrLbl = new System.Windows.Forms.Label();
		this.PMonPwrUnits = new System.Windows.Forms.Label();
		this.PMonPwrTxt = new System.Windows.Forms.TextBox();
		this.LStat = new System.Windows.Forms.Label();
		this.LStatLbl = new System.Windows.Forms.Label();
		this.LMonUnits = new System.Windows.Forms.Label();
		this.LMonLbl = new System.Windows.Forms.Label();
		this.LMonTxt = new System.Windows.Forms.TextBox();
		this.PMonUnits = new System.Windows.Forms.Label();
		this.IMonUnits = new System.Windows.Forms.Label();
		this.PMonLbl = new System.Windows.Forms.Label();
		this.IMonLbl = new System.Windows.Forms.Label();
		this.PMonTxt = new System.Windows.Forms.TextBox();
		this.IMonTxt = new System.Windows.Forms.TextBox();
		this.ControlGrp = new System.Windows.Forms.GroupBox();
		this.EnableChk = new System.Windows.Forms.CheckBox();
		this.SetPwrUnits = new System.Windows.Forms.Label();
		this.SetMaxLbl = new System.Windows.Forms.Label();
		this.SetPwrLbl = new System.Windows.Forms.Label();
		this.SetMinLbl = new System.Windows.Forms.Label();
		this.SetUnits = new System.Windows.Forms.Label();
		this.SetBar = new System.Windows.Forms.TrackBar();
		this.SetPwrTxt = new System.Windows.Forms.TextBox();
		this.SetLbl = new System.Windows.Forms.Label();
		this.SetTxt = new System.Windows.Forms.TextBox();
		this.BehaviorGrp = new System.Windows.Forms.GroupBox();
		this.InterlockLbl = new System.Windows.Forms.Label();
		this.InterlockYesRad = new System.Windows.Forms.RadioButton();
		this.InterlockNoRad = new System.Windows.Forms.RadioButton();
		this.HardwareSettingsGrp = new System.Windows.Forms.GroupBox();
		this.PowerChk = new System.Windows.Forms.CheckBox();
		this.TrimpotPwrLbl = new System.Windows.Forms.Label();
		this.TrimpotPwrUnits = new System.Windows.Forms.Label();
		this.TrimpotPwrTxt = new System.Windows.Forms.TextBox();
		this.SetTrimpotUnits = new System.Windows.Forms.Label();
		this.SetTrimpotLbl = new System.Windows.Forms.Label();
		this.PDXferUnits = new System.Windows.Forms.Label();
		this.PDXferTxt = new System.Windows.Forms.TextBox();
		this.PDXferLbl = new System.Windows.Forms.Label();
		this.SetTrimpotTxt = new System.Windows.Forms.TextBox();
		this.PDRangeGrp = new System.Windows.Forms.GroupBox();
		this.PDRngLowRad = new System.Windows.Forms.RadioButton();
		this.PDRngHighRad = new System.Windows.Forms.RadioButton();
		this.OptionalInputGrp = new System.Windows.Forms.GroupBox();
		this.OptionEnableChk = new System.Windows.Forms.CheckBox();
		this.FBModeGrp = new System.Windows.Forms.GroupBox();
		this.CPRad = new System.Windows.Forms.RadioButton();
		this.CCRad = new System.Windows.Forms.RadioButton();
		this.MonitorsGrp.SuspendLayout();
		this.ControlGrp.SuspendLayout();
		((System.ComponentModel.ISupportInitialize)(this.SetBar)).BeginInit();
		this.BehaviorGrp.SuspendLayout();
		this.HardwareSettingsGrp.SuspendLayout();
		this.PDRangeGrp.SuspendLayout();
		this.OptionalInputGrp.SuspendLayout();
		this.FBModeGrp.SuspendLayout();
		this.SuspendLayout();
		// 
		// MonitorsGrp
		// 
		this.MonitorsGrp.Controls.Add(this.PMonPwrLbl);
		this.MonitorsGrp.Controls.Add(this.PMonPwrUnits);
		this.MonitorsGrp.Controls.Add(this.PMonPwrTxt);
		this.MonitorsGrp.Controls.Add(this.LStat);
		this.MonitorsGrp.Controls.Add(this.LStatLbl);
		this.MonitorsGrp.Controls.Add(this.LMonUnits);
		this.MonitorsGrp.Controls.Add(this.LMonLbl);
		this.MonitorsGrp.Controls.Add(this.LMonTxt);
		this.MonitorsGrp.Controls.Add(this.PMonUnits);
		this.MonitorsGrp.Controls.Add(this.IMonUnits);
		this.MonitorsGrp.Controls.Add(this.PMonLbl);
		this.MonitorsGrp.Controls.Add(this.IMonLbl);
		this.MonitorsGrp.Controls.Add(this.PMonTxt);
		this.MonitorsGrp.Controls.Add(this.IMonTxt);
		this.MonitorsGrp.Location = new System.Drawing.Point(0, 257);
		this.MonitorsGrp.Name = "MonitorsGrp";
		this.MonitorsGrp.Size = new System.Drawing.Size(507, 71);
		this.MonitorsGrp.TabIndex = 3;
		this.MonitorsGrp.TabStop = false;
		this.MonitorsGrp.Text = "Monitors";
		// 
		// PMonPwrLbl
		// 
		this.PMonPwrLbl.AutoSize = true;
		this.PMonPwrLbl.Location = new System.Drawing.Point(210, 45);
		this.PMonPwrLbl.Margin = new System.Windows.Forms.Padding(0);
		this.PMonPwrLbl.Name = "PMonPwrLbl";
		this.PMonPwrLbl.Size = new System.Drawing.Size(19, 13);
		this.PMonPwrLbl.TabIndex = 14;
		this.PMonPwrLbl.Text = "=>";
		// 
		// PMonPwrUnits
		// 
		this.PMonPwrUnits.AutoSize = true;
		this.PMonPwrUnits.Location = new System.Drawing.Point(300, 45);
		this.PMonPwrUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.PMonPwrUnits.Name = "PMonPwrUnits";
		this.PMonPwrUnits.Size = new System.Drawing.Size(26, 13);
		this.PMonPwrUnits.TabIndex = 13;
		this.PMonPwrUnits.Text = "mW";
		// 
		// PMonPwrTxt
		// 
		this.PMonPwrTxt.Location = new System.Drawing.Point(232, 42);
		this.PMonPwrTxt.Name = "PMonPwrTxt";
		this.PMonPwrTxt.ReadOnly = true;
		this.PMonPwrTxt.Size = new System.Drawing.Size(65, 20);
		this.PMonPwrTxt.TabIndex = 12;
		this.PMonPwrTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		// 
		// LStat
		// 
		this.LStat.AutoSize = true;
		this.LStat.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point,((byte)(0)));
		this.LStat.ForeColor = System.Drawing.Color.ForestGreen;
		this.LStat.Location = new System.Drawing.Point(412, 45);
		this.LStat.Name = "LStat";
		this.LStat.Size = new System.Drawing.Size(24, 13);
		this.LStat.TabIndex = 11;
		this.LStat.Text = "OK";
		// 
		// LStatLbl
		// 
		this.LStatLbl.AutoSize = true;
		this.LStatLbl.Location = new System.Drawing.Point(340, 45);
		this.LStatLbl.Name = "LStatLbl";
		this.LStatLbl.Size = new System.Drawing.Size(64, 13);
		this.LStatLbl.TabIndex = 10;
		this.LStatLbl.Text = "Limit Status:";
		// 
		// LMonUnits
		// 
		this.LMonUnits.AutoSize = true;
		this.LMonUnits.Location = new System.Drawing.Point(483, 19);
		this.LMonUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.LMonUnits.Name = "LMonUnits";
		this.LMonUnits.Size = new System.Drawing.Size(14, 13);
		this.LMonUnits.TabIndex = 8;
		this.LMonUnits.Text = "A";
		// 
		// LMonLbl
		// 
		this.LMonLbl.AutoSize = true;
		this.LMonLbl.Location = new System.Drawing.Point(340, 19);
		this.LMonLbl.Name = "LMonLbl";
		this.LMonLbl.Size = new System.Drawing.Size(69, 13);
		this.LMonLbl.TabIndex = 7;
		this.LMonLbl.Text = "Limit Monitor:";
		// 
		// LMonTxt
		// 
		this.LMonTxt.Location = new System.Drawing.Point(415, 16);
		this.LMonTxt.Name = "LMonTxt";
		this.LMonTxt.ReadOnly = true;
		this.LMonTxt.Size = new System.Drawing.Size(65, 20);
		this.LMonTxt.TabIndex = 6;
		this.LMonTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		// 
		// PMonUnits
		// 
		this.PMonUnits.AutoSize = true;
		this.PMonUnits.Location = new System.Drawing.Point(187, 45);
		this.PMonUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.PMonUnits.Name = "PMonUnits";
		this.PMonUnits.Size = new System.Drawing.Size(20, 13);
		this.PMonUnits.TabIndex = 5;
		this.PMonUnits.Text = "µA";
		// 
		// IMonUnits
		// 
		this.IMonUnits.AutoSize = true;
		this.IMonUnits.Location = new System.Drawing.Point(187, 19);
		this.IMonUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.IMonUnits.Name = "IMonUnits";
		this.IMonUnits.Size = new System.Drawing.Size(14, 13);
		this.IMonUnits.TabIndex = 4;
		this.IMonUnits.Text = "A";
		// 
		// PMonLbl
		// 
		this.PMonLbl.AutoSize = true;
		this.PMonLbl.Location = new System.Drawing.Point(6, 45);
		this.PMonLbl.Name = "PMonLbl";
		this.PMonLbl.Size = new System.Drawing.Size(102, 13);
		this.PMonLbl.TabIndex = 3;
		this.PMonLbl.Text = "Photodiode Monitor:";
		// 
		// IMonLbl
		// 
		this.IMonLbl.AutoSize = true;
		this.IMonLbl.Location = new System.Drawing.Point(6, 19);
		this.IMonLbl.Name = "IMonLbl";
		this.IMonLbl.Size = new System.Drawing.Size(104, 13);
		this.IMonLbl.TabIndex = 2;
		this.IMonLbl.Text = "Laser Diode Current:";
		// 
		// PMonTxt
		// 
		this.PMonTxt.Location = new System.Drawing.Point(119, 42);
		this.PMonTxt.Name = "PMonTxt";
		this.PMonTxt.ReadOnly = true;
		this.PMonTxt.Size = new System.Drawing.Size(65, 20);
		this.PMonTxt.TabIndex = 1;
		this.PMonTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		// 
		// IMonTxt
		// 
		this.IMonTxt.Location = new System.Drawing.Point(119, 16);
		this.IMonTxt.Name = "IMonTxt";
		this.IMonTxt.ReadOnly = true;
		this.IMonTxt.Size = new System.Drawing.Size(65, 20);
		this.IMonTxt.TabIndex = 0;
		this.IMonTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		// 
		// ControlGrp
		// 
		this.ControlGrp.Controls.Add(this.EnableChk);
		this.ControlGrp.Controls.Add(this.SetPwrUnits);
		this.ControlGrp.Controls.Add(this.SetMaxLbl);
		this.ControlGrp.Controls.Add(this.SetPwrLbl);
		this.ControlGrp.Controls.Add(this.SetMinLbl);
		this.ControlGrp.Controls.Add(this.SetUnits);
		this.ControlGrp.Controls.Add(this.SetBar);
		this.ControlGrp.Controls.Add(this.SetPwrTxt);
		this.ControlGrp.Controls.Add(this.SetLbl);
		this.ControlGrp.Controls.Add(this.SetTxt);
		this.ControlGrp.Controls.Add(this.BehaviorGrp);
		this.ControlGrp.Location = new System.Drawing.Point(0, 156);
		this.ControlGrp.Name = "ControlGrp";
		this.ControlGrp.Size = new System.Drawing.Size(507, 95);
		this.ControlGrp.TabIndex = 4;
		this.ControlGrp.TabStop = false;
		this.ControlGrp.Text = "PLD Control";
		// 
		// EnableChk
		// 
		this.EnableChk.AutoSize = true;
		this.EnableChk.Location = new System.Drawing.Point(216, 50);
		this.EnableChk.Name = "EnableChk";
		this.EnableChk.Size = new System.Drawing.Size(94, 17);
		this.EnableChk.TabIndex = 13;
		this.EnableChk.Text = "Enable Output";
		this.EnableChk.UseVisualStyleBackColor = true;
		this.EnableChk.CheckedChanged += new System.EventHandler(this.EnableChk_CheckedChanged);
		// 
		// SetPwrUnits
		// 
		this.SetPwrUnits.AutoSize = true;
		this.SetPwrUnits.Location = new System.Drawing.Point(279, 23);
		this.SetPwrUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.SetPwrUnits.Name = "SetPwrUnits";
		this.SetPwrUnits.Size = new System.Drawing.Size(26, 13);
		this.SetPwrUnits.TabIndex = 12;
		this.SetPwrUnits.Text = "mW";
		// 
		// SetMaxLbl
		// 
		this.SetMaxLbl.AutoSize = true;
		this.SetMaxLbl.Location = new System.Drawing.Point(216, 70);
		this.SetMaxLbl.Name = "SetMaxLbl";
		this.SetMaxLbl.Size = new System.Drawing.Size(33, 13);
		this.SetMaxLbl.TabIndex = 3;
		this.SetMaxLbl.Text = "(Max)";
		// 
		// SetPwrLbl
		// 
		this.SetPwrLbl.AutoSize = true;
		this.SetPwrLbl.Location = new System.Drawing.Point(158, 23);
		this.SetPwrLbl.Name = "SetPwrLbl";
		this.SetPwrLbl.Size = new System.Drawing.Size(47, 13);
		this.SetPwrLbl.TabIndex = 11;
		this.SetPwrLbl.Text = "Eq. Pwr:";
		// 
		// SetMinLbl
		// 
		this.SetMinLbl.Location = new System.Drawing.Point(7, 70);
		this.SetMinLbl.Name = "SetMinLbl";
		this.SetMinLbl.Size = new System.Drawing.Size(52, 13);
		this.SetMinLbl.TabIndex = 4;
		this.SetMinLbl.Text = "(Min)";
		this.SetMinLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
		// 
		// SetUnits
		// 
		this.SetUnits.AutoSize = true;
		this.SetUnits.Location = new System.Drawing.Point(127, 22);
		this.SetUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.SetUnits.Name = "SetUnits";
		this.SetUnits.Size = new System.Drawing.Size(20, 13);
		this.SetUnits.TabIndex = 10;
		this.SetUnits.Text = "µA";
		// 
		// SetBar
		// 
		this.SetBar.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
						| System.Windows.Forms.AnchorStyles.Left)));
		this.SetBar.LargeChange = 10;
		this.SetBar.Location = new System.Drawing.Point(59, 47);
		this.SetBar.Margin = new System.Windows.Forms.Padding(0);
		this.SetBar.Maximum = 100;
		this.SetBar.Name = "SetBar";
		this.SetBar.Size = new System.Drawing.Size(154, 45);
		this.SetBar.TabIndex = 0;
		this.SetBar.TickFrequency = 10;
		this.SetBar.Scroll += new System.EventHandler(this.SetBar_Scroll);
		// 
		// SetPwrTxt
		// 
		this.SetPwrTxt.Location = new System.Drawing.Point(211, 20);
		this.SetPwrTxt.Name = "SetPwrTxt";
		this.SetPwrTxt.ReadOnly = true;
		this.SetPwrTxt.Size = new System.Drawing.Size(65, 20);
		this.SetPwrTxt.TabIndex = 9;
		this.SetPwrTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		// 
		// SetLbl
		// 
		this.SetLbl.AutoSize = true;
		this.SetLbl.Location = new System.Drawing.Point(4, 22);
		this.SetLbl.Name = "SetLbl";
		this.SetLbl.Size = new System.Drawing.Size(49, 13);
		this.SetLbl.TabIndex = 8;
		this.SetLbl.Text = "Setpoint:";
		// 
		// SetTxt
		// 
		this.SetTxt.Location = new System.Drawing.Point(59, 19);
		this.SetTxt.Name = "SetTxt";
		this.SetTxt.Size = new System.Drawing.Size(65, 20);
		this.SetTxt.TabIndex = 7;
		this.SetTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		this.SetTxt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.SetTxt_KeyDown);
		this.SetTxt.Leave += new System.EventHandler(this.SetTxt_Leave);
		this.SetTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.SetTxt_KeyPress);
		// 
		// BehaviorGrp
		// 
		this.BehaviorGrp.Controls.Add(this.InterlockLbl);
		this.BehaviorGrp.Controls.Add(this.InterlockYesRad);
		this.BehaviorGrp.Controls.Add(this.InterlockNoRad);
		this.BehaviorGrp.Location = new System.Drawing.Point(311, 19);
		this.BehaviorGrp.Name = "BehaviorGrp";
		this.BehaviorGrp.Size = new System.Drawing.Size(189, 70);
		this.BehaviorGrp.TabIndex = 5;
		this.BehaviorGrp.TabStop = false;
		this.BehaviorGrp.Text = "Temp Limit Behavior";
		// 
		// InterlockLbl
		// 
		this.InterlockLbl.Location = new System.Drawing.Point(6, 21);
		this.InterlockLbl.Name = "InterlockLbl";
		this.InterlockLbl.Size = new System.Drawing.Size(128, 43);
		this.InterlockLbl.TabIndex = 12;
		this.InterlockLbl.Text = "If temperature control limits are exceeded, shut down laser diode current:";
		// 
		// InterlockYesRad
		// 
		this.InterlockYesRad.AutoSize = true;
		this.InterlockYesRad.Location = new System.Drawing.Point(140, 19);
		this.InterlockYesRad.Name = "InterlockYesRad";
		this.InterlockYesRad.Size = new System.Drawing.Size(43, 17);
		this.InterlockYesRad.TabIndex = 10;
		this.InterlockYesRad.TabStop = true;
		this.InterlockYesRad.Text = "Yes";
		this.InterlockYesRad.UseVisualStyleBackColor = true;
		this.InterlockYesRad.CheckedChanged += new System.EventHandler(this.InterlockYesRad_CheckedChanged);
		//
		// InterlockNoRad
		// 
		this.InterlockNoRad.AutoSize = true;
		this.InterlockNoRad.Location = new System.Drawing.Point(140, 43);
		this.InterlockNoRad.Name = "InterlockNoRad";
		this.InterlockNoRad.Size = new System.Drawing.Size(39, 17);
		this.InterlockNoRad.TabIndex = 11;
		this.InterlockNoRad.TabStop = true;
		this.InterlockNoRad.Text = "No";
		this.InterlockNoRad.UseVisualStyleBackColor = true;
		this.InterlockNoRad.CheckedChanged += new System.EventHandler(this.InterlockNoRad_CheckedChanged);
		// 
		// HardwareSettingsGrp
		// 
		this.HardwareSettingsGrp.Controls.Add(this.PowerChk);
		this.HardwareSettingsGrp.Controls.Add(this.TrimpotPwrLbl);
		this.HardwareSettingsGrp.Controls.Add(this.TrimpotPwrUnits);
		this.HardwareSettingsGrp.Controls.Add(this.TrimpotPwrTxt);
		this.HardwareSettingsGrp.Controls.Add(this.SetTrimpotUnits);
		this.HardwareSettingsGrp.Controls.Add(this.SetTrimpotLbl);
		this.HardwareSettingsGrp.Controls.Add(this.PDXferUnits);
		this.HardwareSettingsGrp.Controls.Add(this.PDXferTxt);
		this.HardwareSettingsGrp.Controls.Add(this.PDXferLbl);
		this.HardwareSettingsGrp.Controls.Add(this.SetTrimpotTxt);
		this.HardwareSettingsGrp.Controls.Add(this.PDRangeGrp);
		this.HardwareSettingsGrp.Controls.Add(this.OptionalInputGrp);
		this.HardwareSettingsGrp.Controls.Add(this.FBModeGrp);
		this.HardwareSettingsGrp.Location = new System.Drawing.Point(0, 0);
		this.HardwareSettingsGrp.Name = "HardwareSettingsGrp";
		this.HardwareSettingsGrp.Size = new System.Drawing.Size(507, 150);
		this.HardwareSettingsGrp.TabIndex = 6;
		this.HardwareSettingsGrp.TabStop = false;
		this.HardwareSettingsGrp.Text = "Hardware Settings";
		// 
		// PowerChk
		// 
		this.PowerChk.AutoSize = true;
		this.PowerChk.Location = new System.Drawing.Point(287, 121);
		this.PowerChk.Name = "PowerChk";
		this.PowerChk.Size = new System.Drawing.Size(167, 17);
		this.PowerChk.TabIndex = 13;
		this.PowerChk.Text = "Convert PD Current To Power";
		this.PowerChk.UseVisualStyleBackColor = true;
		this.PowerChk.CheckedChanged += new System.EventHandler(this.PowerChk_CheckedChanged);
		// 
		// TrimpotPwrLbl
		// 
		this.TrimpotPwrLbl.AutoSize = true;
		this.TrimpotPwrLbl.Location = new System.Drawing.Point(2, 122);
		this.TrimpotPwrLbl.Name = "TrimpotPwrLbl";
		this.TrimpotPwrLbl.Size = new System.Drawing.Size(111, 13);
		this.TrimpotPwrLbl.TabIndex = 12;
		this.TrimpotPwrLbl.Text = "Equivalent PD Power:";
		// 
		// TrimpotPwrUnits
		// 
		this.TrimpotPwrUnits.AutoSize = true;
		this.TrimpotPwrUnits.Location = new System.Drawing.Point(187, 122);
		this.TrimpotPwrUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.TrimpotPwrUnits.Name = "TrimpotPwrUnits";
		this.TrimpotPwrUnits.Size = new System.Drawing.Size(26, 13);
		this.TrimpotPwrUnits.TabIndex = 11;
		this.TrimpotPwrUnits.Text = "mW";
		// 
		// TrimpotPwrTxt
		// 
		this.TrimpotPwrTxt.Location = new System.Drawing.Point(119, 119);
		this.TrimpotPwrTxt.Name = "TrimpotPwrTxt";
		this.TrimpotPwrTxt.ReadOnly = true;
		this.TrimpotPwrTxt.Size = new System.Drawing.Size(65, 20);
		this.TrimpotPwrTxt.TabIndex = 10;
		this.TrimpotPwrTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		// 
		// SetTrimpotUnits
		// 
		this.SetTrimpotUnits.AutoSize = true;
		this.SetTrimpotUnits.Location = new System.Drawing.Point(187, 96);
		this.SetTrimpotUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.SetTrimpotUnits.Name = "SetTrimpotUnits";
		this.SetTrimpotUnits.Size = new System.Drawing.Size(32, 13);
		this.SetTrimpotUnits.TabIndex = 9;
		this.SetTrimpotUnits.Text = "µA/A";
		// 
		// SetTrimpotLbl
		// 
		this.SetTrimpotLbl.AutoSize = true;
		this.SetTrimpotLbl.Location = new System.Drawing.Point(3, 96);
		this.SetTrimpotLbl.Name = "SetTrimpotLbl";
		this.SetTrimpotLbl.Size = new System.Drawing.Size(87, 13);
		this.SetTrimpotLbl.TabIndex = 8;
		this.SetTrimpotLbl.Text = "Setpoint Trimpot:";
		// 
		// PDXferUnits
		// 
		this.PDXferUnits.AutoSize = true;
		this.PDXferUnits.Location = new System.Drawing.Point(468, 96);
		this.PDXferUnits.Margin = new System.Windows.Forms.Padding(0,0,3,0);
		this.PDXferUnits.Name = "PDXferUnits";
		this.PDXferUnits.Size = new System.Drawing.Size(30, 13);
		this.PDXferUnits.TabIndex = 7;
		this.PDXferUnits.Text = "A/W";
		// 
		// PDXferTxt
		// 
		this.PDXferTxt.Location = new System.Drawing.Point(400, 93);
		this.PDXferTxt.Name = "PDXferTxt";
		this.PDXferTxt.Size = new System.Drawing.Size(65, 20);
		this.PDXferTxt.TabIndex = 7;
		this.PDXferTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		this.PDXferTxt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.PDXferTxt_KeyDown);
		this.PDXferTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.PDXferTxt_KeyPress);
		this.PDXferTxt.Leave += new System.EventHandler(this.PDXferTxt_Leave);
		// 
		// PDXferLbl
		// 
		this.PDXferLbl.AutoSize = true;
		this.PDXferLbl.Location = new System.Drawing.Point(283, 96);
		this.PDXferLbl.Name = "PDXferLbl";
		this.PDXferLbl.Size = new System.Drawing.Size(111, 13);
		this.PDXferLbl.TabIndex = 6;
		this.PDXferLbl.Text = "PD Transfer Function:";
		// 
		// SetTrimpotTxt
		// 
		this.SetTrimpotTxt.Location = new System.Drawing.Point(119, 93);
		this.SetTrimpotTxt.Name = "SetTrimpotTxt";
		this.SetTrimpotTxt.Size = new System.Drawing.Size(65, 20);
		this.SetTrimpotTxt.TabIndex = 6;
		this.SetTrimpotTxt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
		this.SetTrimpotTxt.KeyDown += new System.Windows.Forms.KeyEventHandler(this.SetTrimpotTxt_KeyDown);
		this.SetTrimpotTxt.Leave += new System.EventHandler(this.SetTrimpotTxt_Leave);
		this.SetTrimpotTxt.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.SetTrimpotTxt_KeyPress);
		// 
		// PDRangeGrp
		// 
		this.PDRangeGrp.Controls.Add(this.PDRngLowRad);
		this.PDRangeGrp.Controls.Add(this.PDRngHighRad);
		this.PDRangeGrp.Location = new System.Drawing.Point(172, 19);
		this.PDRangeGrp.Name = "PDRangeGrp";
		this.PDRangeGrp.Size = new System.Drawing.Size(161, 68);
		this.PDRangeGrp.TabIndex = 5;
		this.PDRangeGrp.TabStop = false;
		this.PDRangeGrp.Text = "Photodiode Range";
		// 
		// PDRngLowRad
		// 
		this.PDRngLowRad.AutoSize = true;
		this.PDRngLowRad.Location = new System.Drawing.Point(6, 42);
		this.PDRngLowRad.Name = "PDRngLowRad";
		this.PDRngLowRad.Size = new System.Drawing.Size(85, 17);
		this.PDRngLowRad.TabIndex = 1;
		this.PDRngLowRad.TabStop = true;
		this.PDRngLowRad.Text = "Low (500µA)";
		this.PDRngLowRad.UseVisualStyleBackColor = true;
		this.PDRngLowRad.CheckedChanged += new System.EventHandler(this.PDRngLowRad_CheckedChanged);
		// 
		// PDRngHighRad
		// 
		this.PDRngHighRad.AutoSize = true;
		this.PDRngHighRad.Location = new System.Drawing.Point(6, 19);
		this.PDRngHighRad.Name = "PDRngHighRad";
		this.PDRngHighRad.Size = new System.Drawing.Size(77, 17);
		this.PDRngHighRad.TabIndex = 0;
		this.PDRngHighRad.TabStop = true;
		this.PDRngHighRad.Text = "High (5mA)";
		this.PDRngHighRad.UseVisualStyleBackColor = true;
		this.PDRngHighRad.CheckedChanged += new System.EventHandler(this.PDRngHighRad_CheckedChanged);
		// 
		// OptionalInputGrp
		// 
		this.OptionalInputGrp.Controls.Add(this.OptionEnableChk);
		this.OptionalInputGrp.Location = new System.Drawing.Point(339, 19);
		this.OptionalInputGrp.Name = "OptionalInputGrp";
		this.OptionalInputGrp.Size = new System.Drawing.Size(161, 68);
		this.OptionalInputGrp.TabIndex = 4;
		this.OptionalInputGrp.TabStop = false;
		this.OptionalInputGrp.Text = "Optional Inputs";
		// 
		// OptionEnableChk
		// 
		this.OptionEnableChk.AutoSize = true;
		this.OptionEnableChk.Location = new System.Drawing.Point(6, 20);
		this.OptionEnableChk.Name = "OptionEnableChk";
		this.OptionEnableChk.Size = new System.Drawing.Size(136, 17);
		this.OptionEnableChk.TabIndex = 0;
		this.OptionEnableChk.Text = "Local switch is enabled";
		this.OptionEnableChk.UseVisualStyleBackColor = true;
		// 
		// FBModeGrp
		// 
		this.FBModeGrp.Controls.Add(this.CPRad);
		this.FBModeGrp.Controls.Add(this.CCRad);
		this.FBModeGrp.Location = new System.Drawing.Point(6, 19);
		this.FBModeGrp.Name = "FBModeGrp";
		this.FBModeGrp.Size = new System.Drawing.Size(160, 68);
		this.FBModeGrp.TabIndex = 3;
		this.FBModeGrp.TabStop = false;
		this.FBModeGrp.Text = "Feedback Mode";
		// 
		// CPRad
		// 
		this.CPRad.AutoSize = true;
		this.CPRad.Location = new System.Drawing.Point(6, 42);
		this.CPRad.Name = "CPRad";
		this.CPRad.Size = new System.Drawing.Size(130, 17);
		this.CPRad.TabIndex = 1;
		this.CPRad.TabStop = true;
		this.CPRad.Text = "Constant Power Mode";
		this.CPRad.UseVisualStyleBackColor = true;
		this.CPRad.CheckedChanged += new System.EventHandler(this.CPRad_CheckedChanged);
		// 
		// CCRad
		// 
		this.CCRad.AutoSize = true;
		this.CCRad.Location = new System.Drawing.Point(6, 19);
		this.CCRad.Name = "CCRad";
		this.CCRad.Size = new System.Drawing.Size(134, 17);
		this.CCRad.TabIndex = 0;
		this.CCRad.TabStop = true;
		this.CCRad.Text = "Constant Current Mode";
		this.CCRad.UseVisualStyleBackColor = true;
		this.CCRad.CheckedChanged += new System.EventHandler(this.CCRad_CheckedChanged);
		// 
		// PLD12K5CHCtl
		// 
		this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
		this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
		this.Controls.Add(this.HardwareSettingsGrp);
		this.Controls.Add(this.ControlGrp);
		this.Controls.Add(this.MonitorsGrp);
		this.Name = "PLD12K5CHCtl";
		this.Size = new System.Drawing.Size(507, 328);
		this.Load += new System.EventHandler(this.PLD12K5CHCtl_Load);
		this.MonitorsGrp.ResumeLayout(false);
		this.MonitorsGrp.PerformLayout();
		this.ControlGrp.ResumeLayout(false);
		this.ControlGrp.PerformLayout();
		((System.ComponentModel.ISupportInitialize)(this.SetBar)).EndInit();
		this.BehaviorGrp.ResumeLayout(false);
		this.BehaviorGrp.PerformLayout();
		this.HardwareSettingsGrp.ResumeLayout(false);
		this.HardwareSettingsGrp.PerformLayout();
		this.PDRangeGrp.ResumeLayout(false);
		this.PDRangeGrp.PerformLayout();
		this.OptionalInputGrp.ResumeLayout(false);
		this.OptionalInputGrp.PerformLayout();
		this.FBModeGrp.ResumeLayout(false);
		this.FBModeGrp.PerformLayout();
		this.ResumeLayout(false);

	}
	#endregion
	
	#endregion
	#endregion
	
}

}
