using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.Win32;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using static Microsoft.VisualBasic.Interaction;

namespace LANVENO
{
	public class FrmInstall : System.Windows.Forms.Form
	{
		#region "[Windows Form Designer generated code]"

		public FrmInstall() : base()
		{
			//Essa chamada é exigida pelo Windows Form Designer.
			InitializeComponent();

			Load += FrmInstall_Load;
		}

		//Form substitui dispose para limpar a lista de componentes.
		protected override void Dispose(bool disposing)
		{
			if (disposing) {
				if (components != null) {
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		//Requerido pelo Windows Form Designer
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label _lblHeadLine;

		internal virtual System.Windows.Forms.Label lblHeadLine {
			get { return _lblHeadLine; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _lblHeadLine = value; }
		}

		private System.Windows.Forms.Label _Label1;

		internal virtual System.Windows.Forms.Label Label1 {
			get { return _Label1; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label1 = value; }
		}

		private System.Windows.Forms.Label _Label2;

		internal virtual System.Windows.Forms.Label Label2 {
			get { return _Label2; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _Label2 = value; }
		}

		private System.Windows.Forms.TextBox _txtDest;

		internal virtual System.Windows.Forms.TextBox txtDest {
			get { return _txtDest; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _txtDest = value; }
		}

		private System.Windows.Forms.CheckBox _chkRestart;

		internal virtual System.Windows.Forms.CheckBox chkRestart {
			get { return _chkRestart; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set { _chkRestart = value; }
		}

		private System.Windows.Forms.Button _cmdInstall;

		internal virtual System.Windows.Forms.Button cmdInstall {
			get { return _cmdInstall; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = cmdInstall_Click;
				if (_cmdInstall != null) {
					_cmdInstall.Click -= handler;
				}
				_cmdInstall = value;
				if (_cmdInstall != null) {
					_cmdInstall.Click += handler;
				}
			}
		}

		private System.Windows.Forms.Button _cmdCancel;

		internal virtual System.Windows.Forms.Button cmdCancel {
			get { return _cmdCancel; }
			[MethodImpl(MethodImplOptions.Synchronized)]
			set {
				System.EventHandler handler = cmdCancel_Click;
				if (_cmdCancel != null) {
					_cmdCancel.Click -= handler;
				}
				_cmdCancel = value;
				if (_cmdCancel != null) {
					_cmdCancel.Click += handler;
				}
			}
		}
		//OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
		//Pode ser modificado usando o Windows Form Designer.  
		//Não o modifique usando o editor de código.
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.cmdInstall = new System.Windows.Forms.Button();
			this.lblHeadLine = new System.Windows.Forms.Label();
			this.Label1 = new System.Windows.Forms.Label();
			this.Label2 = new System.Windows.Forms.Label();
			this.txtDest = new System.Windows.Forms.TextBox();
			this.chkRestart = new System.Windows.Forms.CheckBox();
			this.cmdCancel = new System.Windows.Forms.Button();
			this.SuspendLayout();
			//
			//cmdInstall
			//
			this.cmdInstall.Location = new System.Drawing.Point(20, 216);
			this.cmdInstall.Name = "cmdInstall";
			this.cmdInstall.Size = new System.Drawing.Size(96, 23);
			this.cmdInstall.TabIndex = 4;
			this.cmdInstall.Text = "&Instalar AddOn";
			//
			//lblHeadLine
			//
			this.lblHeadLine.Font = new System.Drawing.Font("Microsoft Sans Serif", 12, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, 177);
			this.lblHeadLine.Location = new System.Drawing.Point(16, 16);
			this.lblHeadLine.Name = "lblHeadLine";
			this.lblHeadLine.Size = new System.Drawing.Size(476, 59);
			this.lblHeadLine.TabIndex = 2;
			this.lblHeadLine.Text = "Título";
			//
			//Label1
			//
			this.Label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 12, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, 177);
			this.Label1.Location = new System.Drawing.Point(16, 40);
			this.Label1.Name = "Label1";
			this.Label1.Size = new System.Drawing.Size(416, 24);
			this.Label1.TabIndex = 3;
			//
			//Label2
			//
			this.Label2.AutoSize = true;
			this.Label2.Location = new System.Drawing.Point(17, 88);
			this.Label2.Name = "Label2";
			this.Label2.Size = new System.Drawing.Size(100, 13);
			this.Label2.TabIndex = 4;
			this.Label2.Text = "Pasta de instalação";
			//
			//txtDest
			//
			this.txtDest.Enabled = false;
			this.txtDest.Location = new System.Drawing.Point(20, 113);
			this.txtDest.Name = "txtDest";
			this.txtDest.Size = new System.Drawing.Size(472, 20);
			this.txtDest.TabIndex = 0;
			//
			//chkRestart
			//
			this.chkRestart.AutoSize = true;
			this.chkRestart.Enabled = false;
			this.chkRestart.Location = new System.Drawing.Point(20, 165);
			this.chkRestart.Name = "chkRestart";
			this.chkRestart.Size = new System.Drawing.Size(187, 17);
			this.chkRestart.TabIndex = 2;
			this.chkRestart.Text = "Reiniciar o SBO após a instalação";
			//
			//cmdCancel
			//
			this.cmdCancel.Location = new System.Drawing.Point(122, 216);
			this.cmdCancel.Name = "cmdCancel";
			this.cmdCancel.Size = new System.Drawing.Size(96, 23);
			this.cmdCancel.TabIndex = 5;
			this.cmdCancel.Text = "&Cancelar";
			//
			//FrmInstall
			//
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(522, 268);
			this.Controls.Add(this.cmdCancel);
			this.Controls.Add(this.chkRestart);
			this.Controls.Add(this.txtDest);
			this.Controls.Add(this.Label2);
			this.Controls.Add(this.Label1);
			this.Controls.Add(this.lblHeadLine);
			this.Controls.Add(this.cmdInstall);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FrmInstall";
			this.Text = "Instalação de AddOn";
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		#region [Inicialização - Variaveis e Funções]

		#region [Inicialização - WinApi]

		[DllImport("AddOnInstallAPI.dll", EntryPoint = "EndInstallEx", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern int EndInstallEx([MarshalAs(UnmanagedType.VBByRefStr)] ref string errInfo, bool success);

		[DllImport("AddOnInstallAPI.dll", EntryPoint = "EndUninstall", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern int EndUninstall([MarshalAs(UnmanagedType.VBByRefStr)] ref string errInfo, bool success); 

		[DllImport("AddOnInstallAPI.dll", EntryPoint = "SetAddOnFolder", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern int SetAddOnFolder([MarshalAs(UnmanagedType.VBByRefStr)] ref string path);

		[DllImport("AddOnInstallAPI.dll", EntryPoint = "RestartNeeded", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern Int32 RestartNeeded();
        
        [DllImport("AddOnInstallAPI.dll", EntryPoint = "B1Info", ExactSpelling = true, CharSet = CharSet.Ansi, SetLastError = true)]
		public static extern int B1Info([MarshalAs(UnmanagedType.AnsiBStr)]ref string lpBuffer, Int32 length);
        
        #endregion
        #region [Inicialização - Variaveis]

		private string _AddonName;
		private string _NamespaceAddon;
		private List<AddonFile> _ListAddonFiles;
		private string _PathDllAddOnInstallAPI;
		private string _PathDestino;

		private class AddonFile
		{
			public string Name;
			public string Ext;
			public string SubDiretorio;
			public string NomeSubstituto;
			public AddonFile(string fileName, string fileExt, string SubDir = null, string NomeSub = null)
			{
				Name = fileName;
				Ext = fileExt;
				SubDiretorio = SubDir;
				NomeSubstituto = NomeSub;
			}
		}
		private void InitializeInstall()
		{
			try {
				//Faz a inicialização do instalado com as informações do Addon
				InitializeInstallMyAddOn();

				//Verifica se foi repassado algum parametro já para a realização da instalação
				if (System.Environment.GetCommandLineArgs().Length == 2) {
					string arg = System.Environment.GetCommandLineArgs()[1];

					//Se foi selecionado para a desinstalação
					if (arg.ToUpper() == "/U") {
						UnInstall();
						return;
					}

					//Quebra o parametro para pegar o caminho do SBO e caminho onde instalar o addon
					string[] parameters = arg.Split('|');
					_PathDestino = parameters[0];
					txtDest.Text = _PathDestino;

					_PathDllAddOnInstallAPI = parameters[1];
					_PathDllAddOnInstallAPI = _PathDllAddOnInstallAPI.Remove(_PathDllAddOnInstallAPI.Length - 19, 19);

				} else {
					MsgBox("É necessário que o Sap Business One esteja em execução para a instalação ou desinstalação.", MsgBoxStyle.Critical, "Erro");
					System.Windows.Forms.Application.Exit();
				}

			} catch (Exception ex) {
				ShowError(ex);
			}
		}

		/// <summary>
		/// Recupera o valor do registro do caminho
		/// </summary>
		/// <returns></returns>
		public string GetPath()
		{
			string ErrInfo = "";
			string path = GetRegValue(RegistryHive.LocalMachine, "SOFTWARE", _AddonName, ref ErrInfo);
			if (string.IsNullOrEmpty(path)) {
				MsgBox("Erro encontrado: " + ErrInfo, MsgBoxStyle.Critical, "Erro");
			}

			return path;
		}

		/// <summary>
		/// Recupera uma chave do registro sem invadir quando não existir
		/// </summary>
		/// <param name="Hive"></param>
		/// <param name="Key"></param>
		/// <param name="ValueName"></param>
		/// <param name="ErrInfo"></param>
		/// <returns></returns>
		public string GetRegValue(RegistryHive Hive, string Key, string ValueName, [Optional, DefaultParameterValue("")] ref string ErrInfo)
		{
			RegistryKey key = null;
			string returnValue = null;
			switch (Hive) {
				case RegistryHive.ClassesRoot:
					key = Registry.ClassesRoot;
					break;
				case RegistryHive.CurrentConfig:
					key = Registry.CurrentConfig;
					break;
				case RegistryHive.CurrentUser:
					key = Registry.CurrentUser;
					break;
				case RegistryHive.DynData:
					key = Registry.DynData;
					break;
				case RegistryHive.LocalMachine:
					key = Registry.LocalMachine;
					break;
				case RegistryHive.PerformanceData:
					key = Registry.PerformanceData;
					break;
				case RegistryHive.Users:
					key = Registry.Users;
					break;
			}
			try {
				using (RegistryKey subKey = key.OpenSubKey(Key)) {
					if (subKey != null) {
						returnValue = Convert.ToString(subKey.GetValue(ValueName));
					}
				}
			} catch (Exception ex) {
				ErrInfo = ex.Message;
			} finally {
				if (string.IsNullOrEmpty(ErrInfo) & string.IsNullOrEmpty(returnValue)) {
					ErrInfo = "Nenhum valor encontrado para registro";
				}
			}
			return returnValue;
		}

		/// <summary>
		/// Grava um valor no registro
		/// </summary>
		/// <param name="ParentKeyHive"></param>
		/// <param name="SubKeyName"></param>
		/// <param name="ValueName"></param>
		/// <param name="Value"></param>
		/// <returns></returns>
		public bool WriteToRegistry(RegistryHive ParentKeyHive, string SubKeyName, string ValueName, object Value)
		{
			RegistryKey SubKey, ParentKey = null;
			try {
				// Initialize variable to hold ParentKey in function.

				switch (ParentKeyHive) {
					case RegistryHive.ClassesRoot:
						ParentKey = Registry.ClassesRoot;
						break;
					case RegistryHive.CurrentConfig:
						ParentKey = Registry.CurrentConfig;
						break;
					case RegistryHive.CurrentUser:
						ParentKey = Registry.CurrentUser;
						break;
					case RegistryHive.DynData:
						ParentKey = Registry.DynData;
						break;
					case RegistryHive.LocalMachine:
						ParentKey = Registry.LocalMachine;
						break;
					case RegistryHive.PerformanceData:
						ParentKey = Registry.PerformanceData;
						break;
					case RegistryHive.Users:
						ParentKey = Registry.Users;
						break;
				}

				// Open the SubKey with rights to write
				SubKey = ParentKey.OpenSubKey(SubKeyName, true);

				//if the subkey doesn't exist
				if (SubKey == null) {
					//Create the Subkey
					SubKey = ParentKey.CreateSubKey(SubKeyName);
				}
				//Store the new Value and set return value
				using (SubKey)
					SubKey.SetValue(ValueName, Value);
			} catch (Exception) {
				//Set the return value to false so calling function knows we failed
				return false;
			}
			//return value so calling function knows we were successful
			return true;
		}

		[MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
		private void ExtractFile(string path, string name, string ext, string realname)
		{
			//Quando for alterar o nome do arquivo externo, deve ser passado o nome desejado, no campo "realname"
			string oldName = name + "." + ext;
			string newName = string.IsNullOrEmpty(realname) ? oldName : realname + "." + ext;
			string tempName = name + ".Tmp";
			string patholdName = path + @"\" + oldName;
			string pathnewName = string.IsNullOrEmpty(realname) ? patholdName : path + @"\" + newName;
			string pathtempName = path + @"\" + tempName;

			//Os arquivos são copiados inicialmente com outro nome e depois renomeados ao final do processo
			using (var resourceStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(_NamespaceAddon + "." + oldName)) {
				if (System.IO.File.Exists(pathtempName))
					System.IO.File.Delete(pathtempName);
				using (var tempStream = System.IO.File.Create(pathtempName)) {

					if ((resourceStream == null)) {
						MsgBox("The project is missing '" + oldName + "' as an embeded resource, please read the ReadMe.html, " + "in this sample folder, for further info...", MsgBoxStyle.Critical, "Erro");
						GC.Collect();
						System.Windows.Forms.Application.Exit();
						Close();
						Environment.Exit(0);
					}

					byte[] buffer = new byte[(int)resourceStream.Length + 1];
					resourceStream.Read(buffer, 0, (int)resourceStream.Length);
					tempStream.Write(buffer, 0, (int)resourceStream.Length);
					tempStream.Close();
				}
				if (File.Exists(pathnewName))
					File.Delete(pathnewName);
				File.Move(pathtempName, pathnewName);
			}
		}
		/// <summary>
		/// Executa a desinstalação do addon
		/// </summary>
		private void UnInstall()
		{
			try {
				string path = GetPath();

				if (!(path == "")) {
					if (My.MyProject.Computer.FileSystem.DirectoryExists(path)) {
						My.MyProject.Computer.FileSystem.DeleteDirectory(path, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents);
						MsgBox("Addon " + _AddonName + " foi removido com sucesso.", MsgBoxStyle.Information, "Sucesso");
						string ErrInfo = "";
						EndUninstall(ref ErrInfo, true);
					} else {
						throw new Exception("Pasta do addon " + _AddonName + " não foi encontrada");
					}
				} else {
					throw new Exception("Pasta do addon " + _AddonName + " não foi encontrada");
				}
			} catch (Exception ex) {
				MsgBox("Erro ao desinstalar: " + ex.Message, MsgBoxStyle.Critical, "Erro");
			} finally {
				GC.Collect();
				System.Windows.Forms.Application.Exit();
			}
		}

		/// <summary>
		/// Executa a instalção do addon
		/// </summary>
		private void Install()
		{
			bool success = false;
			try {
				cmdInstall.Enabled = false;

				//Pergunta o diretório onde o caminho do addon no SBO
				Environment.CurrentDirectory = _PathDllAddOnInstallAPI;
				string StrPath = txtDest.Text;
				SetAddOnFolder(ref StrPath);
				this.txtDest.Text = StrPath;
				_PathDestino = txtDest.Text;
				if (!(Directory.Exists(_PathDestino)))
					Directory.CreateDirectory(_PathDestino);

				ExtractFiles(_PathDestino);

				if (chkRestart.Checked) {
					RestartNeeded();
				}

				string ErrInfo = "";
				EndInstallEx(ref ErrInfo, true);
				WriteToRegistry(RegistryHive.LocalMachine, "SOFTWARE", _AddonName, _PathDestino);
				success = true;
				MsgBox("Instalação finalizada com sucesso", MsgBoxStyle.Information, "Sucesso");
				System.Windows.Forms.Application.Exit();
			} catch (Exception ex) {
				MsgBox(ex.Message, MsgBoxStyle.Critical, "Erro ao instalar o addon");
			} finally {
				if (!success) {
					cmdInstall.Enabled = true;
				}
			}
		}

		private void ExtractFiles(string path)
		{
			for (int i = 0; i <= _ListAddonFiles.Count - 1; i++) {
				string pathDestino = path;
				if (!string.IsNullOrEmpty(_ListAddonFiles[i].SubDiretorio)) {
					pathDestino = string.Format(@"{0}\{1}", path, _ListAddonFiles[i].SubDiretorio);
					if (!My.MyProject.Computer.FileSystem.DirectoryExists(pathDestino)) {
						My.MyProject.Computer.FileSystem.CreateDirectory(pathDestino);
					}
				}
				ExtractFile(pathDestino, _ListAddonFiles[i].Name, _ListAddonFiles[i].Ext, _ListAddonFiles[i].NomeSubstituto);
			}
		}

		#endregion
		#region [Inicialização - Eventos do formulário]

		private void FrmInstall_Load(object sender, EventArgs e)
		{
			InitializeInstall();
		}

		private void cmdInstall_Click(System.Object sender, System.EventArgs e)
		{
			Install();
		}

		public void ShowError(Exception ex)
		{
			MsgBox(ex.Message + "\r\nCódigo:" + ex.StackTrace, MsgBoxStyle.Information, "Instalação do addon");
		}

		private void cmdCancel_Click(System.Object sender, System.EventArgs e)
		{
			string ErrInfo = "";
			EndInstallEx(ref ErrInfo, false);
			MessageBox.Show("Instalação cancelada", "Instalação cancelada", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
			System.Windows.Forms.Application.Exit();
		}

		//Realiza o preenchimento das informações de nome do addon, namespace e configuração da lista de arquivos disponiveis para instalação, importante: Campo Name e Ext do objeto AddonFile é CaseSensitive, mantenha o nome do arquivo statico, se a sua DLL se chama "MinhaDLL.dll", preencha da mesma forma Name="MinhaDLL" e Ext = "dll"
		private void InitializeInstallMyAddOn()
		{
			//nome do addon que vai estar disponivel no registro para desinstalção e instalação
            _AddonName = "QUARIREX.EXT";

			//Aqui vai o nome do namespace que vc usou no projeto
            _NamespaceAddon = "LANVENO";

			_ListAddonFiles = new List<AddonFile>();

			//Mapeamento dos arquivos que fazem parte do addon, o campo subdiretorio é opcional e indica a pasta, dentro da pasta do addon, onde o arquivo será salvo
			_ListAddonFiles.Add(new AddonFile(_AddonName, "exe"));
			_ListAddonFiles.Add(new AddonFile("B1.Forms", "dll"));
			_ListAddonFiles.Add(new AddonFile("Interop.SAPbobsCOM", "dll"));
			_ListAddonFiles.Add(new AddonFile("Interop.SAPbouiCOM", "dll"));
			_ListAddonFiles.Add(new AddonFile(string.Format("{0}.exe", _AddonName), "config"));
			
			//Exibe o nome do addon e a versão do instalador no formulário
			this.lblHeadLine.Text = "Welvinex extensões - vs " + My.MyProject.Application.Info.Version.ToString();

            chkRestart.Checked = false;
		}
		#endregion

		#endregion
	}
}
