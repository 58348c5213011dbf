/*
 * Shows a Monday-to-Saturday week of events in a ScheduleBox, with a header of six day columns,
 * week arrows and per-day add buttons, and passes user actions to callbacks that the host
 * registers through the SetHandler methods. The host fills the control by calling SetMonday,
 * SetDataInicial, SetDataFinal and AddEvent. The week arrows only compute a new Monday, check it
 * against the date range and hand it to the week-changed callback. Context menu items carry an
 * Accao tag, and calendario_MenuClick dispatches on that tag. Swapping is a two-step menu flow run
 * by Dragged, Dropped and UndoDrag, and most user actions call UndoDrag first so that a
 * half-finished swap is abandoned.
 */
namespace MilaLia.Gizmox
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using global::Gizmox.WebGUI.Common;
    using global::Gizmox.WebGUI.Common.Resources;
    using global::Gizmox.WebGUI.Forms;
    using MilaLia.Core.Extensions;
    using System.Drawing;
    using MilaLia.Gizmox.Style;


    /// <summary>
    /// Messages, confirmations and the date chooser go through virtual methods that do nothing
    /// here, so a subclass has to supply them.
    /// </summary>
    public class ScheduleManager : UserControlBase
    {
        const int _wHour = 47;
        /// <summary>
        /// Gap in pixels between day columns; it matches the left margin of 7 that the designer
        /// gives each day panel after Monday's.
        /// </summary>
        const int _wInterval = 7;
        /// <summary>
        /// Number of day columns. It is used to split the width and also as the count of
        /// out-of-range dates that blocks week navigation.
        /// </summary>
        const int _columns = 6;
        /// <summary>
        /// Pixels taken off the calendar width in MenuHorario_Load.
        /// </summary>
        const int _scroll = 22;

        /// <summary>
        /// Host callbacks stay null until set and are cleared on Disposed. The week-changed,
        /// details, edit and other-menu callbacks are invoked without a null check, so the host
        /// must set them before those controls are used.
        /// </summary>
        Action<DateTime> _actionToWeekChanged;
        Action<ScheduleBoxEvent> _actionToEventDoubleClick;
        Action<ScheduleBoxEvent> _actionToEventClick;
        Action<DateTime> _actionToAddButton;
        Action<ScheduleBoxEvent> _actionToMenuClickDetails;
        Action<ScheduleBoxEvent> _actionToMenuClickEdit;
        Action<ScheduleBoxEvent> _actionToMenuClickDelete;
        Action<ScheduleBoxEvent> _actionToMenuClickOther;
        Action _actionToCopyWeeks;
        Action _actionToCopyAlternateWeeks;
        Action _actionToEditSchoolTimes;
        Action<ScheduleBoxEvent> _actionToMenuClickDragToWindow;
        /// <summary>
        /// Set by SetReadOnly or SetReadOnlyPre and never cleared here. It stops AddEvent attaching
        /// the default menu and makes the base CanDeleteEvent return false.
        /// </summary>
        bool _ReadOnlyMode;

        /// <summary>
        /// The event chosen as swap source. A non-null value means a swap is in progress, and
        /// UndoDrag tests this first.
        /// </summary>
        ScheduleBoxEvent _eventSource = null;
        /// <summary>
        /// Set by AllowDragDrop; Dragged and Dropped do nothing while it is false.
        /// </summary>
        bool _DragDrop = false;
        /// <summary>
        /// When true, Dropped exchanges the start and end times of the two events itself.
        /// </summary>
        bool _AutoChangeEvent = false;
        Action<ScheduleBoxEvent, ScheduleBoxEvent> _actionToDragDrop = null;
        /// <summary>
        /// Menus saved per event ID while a swap is in progress, so that UndoDrag can put them
        /// back. It is null outside a swap and is also reset by CleanEvents.
        /// </summary>
        Dictionary<string, ContextMenu> _customContextMenu = null;

        /// <summary>
        /// Allowed date range, given by SetDataInicial and SetDataFinal. Until set, both hold
        /// default(DateTime), which is DateTime.MinValue.
        /// </summary>
        DateTime _dataMinima;
        DateTime _dataMaxima;    

          #region Control helpers
        /// <summary>
        /// Get appropriate width
        /// </summary>
        int GetColumnWidth()
        {
            // Reads Parent.Width directly, so a parent must exist. Seven gaps of 7 and a 69-pixel
            // hour column are removed, then the rest is split six ways by integer division: a
            // parent 851 wide gives (851 - 49 - 69) / 6 = 122.
            int wInterval = _wInterval; // spacings
            int wHour = 69;
            int total = wInterval * 7;
            int rest = Parent.Width;
            rest -= total;
            rest -= wHour;
            rest /= _columns;
            return rest;
        }

        /// <summary>
        /// apply a width to all horizontal flow panels
        /// </summary>
        void SetHeaderWidth(int w)
        {
            // Only the day panels are touched. Each panel gets width w and each Label inside it
            // gets w - 23, which leaves room for the 23-pixel add button beside it.
            foreach (Control c1 in fpnlHeader.Controls)
            {
                if (!(c1 is FlowLayoutPanel))
                {
                    continue;
                }

                c1.Width= w;
                c1.Update();

                foreach(Control c2 in c1.Controls)
                {
                    // Exact type comparison, so a subclass of Label is left alone.
                    if (c2.GetType() != typeof(Label))
                    {
                        continue;
                    }
                    c2.Width = w - 23;
                    c2.Update();
                }

            }
        }

        /// <summary>
        /// Used after the add buttons are hidden: each label in a day panel takes the panel's full
        /// width, since the 23 pixels kept for the button are now free.
        /// </summary>
        void SetHeaderWidthAfterHideButtons()
        {
            foreach (Control c1 in fpnlHeader.Controls)
            {
                if (!(c1 is FlowLayoutPanel))
                {
                    continue;
                }

                int newControlW = c1.Width;

                foreach (Control c2 in c1.Controls)
                {
                    if (!(c2 is Label))
                    {
                        continue;
                    }

                    c2.Width = newControlW;
                    c2.Update();
                }
            }
        }

        /// <summary>
        /// Walks the tree depth first and hides every control whose exact type is Button, at any
        /// nesting level.
        /// </summary>
        void HideButtons(Control container)
        {
            foreach(Control c in container.Controls)
            {
                if (c.HasChildren)
                    this.HideButtons(c);
                if (c.GetType() == typeof(Button))
                    c.Hide();
            }
        }

        /// <summary>
        /// Same walk as above, but buttons whose Name appears in ignoreList stay visible.
        /// </summary>
        void HideButtons(Control container, List<string> ignoreList)
        {
            foreach (Control c in container.Controls)
            {
                if (c.HasChildren)
                    this.HideButtons(c, ignoreList);
                if (c.GetType() == typeof(Button) && !ignoreList.Contains(c.Name))
                    c.Hide();
            }
        }
        #endregion

        #region apply styles

        /// <summary>
        /// Each Style method sets a named template and then asks Styler to apply it at once, rather
        /// than waiting for a later render.
        /// </summary>
        public void StyleTopHeaderWith(string panelTemplate)
        {
            pnlCabecalho.CustomTemplate = panelTemplate;
            Styler.ForceApply(pnlCabecalho);
        }

        public void StylebuttonWeekChangeWith(string buttonWeekChangeTemplate)
        {
            btnWeekBefore.CustomTemplate = buttonWeekChangeTemplate;
            Styler.ForceApply(btnWeekBefore);

            btnWeekAfter.CustomTemplate = buttonWeekChangeTemplate;
            Styler.ForceApply(btnWeekAfter);
        }

        /// <summary>
        /// The header row and all six day panels share one template.
        /// </summary>
        public void StyleBottomHeaderWith(string flowLayoutPanelTemplate)
        {
            fpnlHeader.CustomTemplate = flowLayoutPanelTemplate;
            fpnlSegunda.CustomTemplate = flowLayoutPanelTemplate;
            fpnlTerca.CustomTemplate = flowLayoutPanelTemplate;
            fpnlQuarta.CustomTemplate = flowLayoutPanelTemplate;
            fpnlQuinta.CustomTemplate = flowLayoutPanelTemplate;
            fpnlSexta.CustomTemplate = flowLayoutPanelTemplate;
            fpnlSabado.CustomTemplate = flowLayoutPanelTemplate;

            Styler.ForceApply(fpnlHeader);
            Styler.ForceApply(fpnlSegunda);
            Styler.ForceApply(fpnlTerca);
            Styler.ForceApply(fpnlQuarta);
            Styler.ForceApply(fpnlQuinta);
            Styler.ForceApply(fpnlSexta);
            Styler.ForceApply(fpnlSabado);
        }

        public void StyleHeaderTextWith(string labelTemplate)
        {
            lblDatas.CustomTemplate = labelTemplate;          
            lblSegunda.CustomTemplate = labelTemplate;       
            lblTerca.CustomTemplate = labelTemplate;      
            lblQuarta.CustomTemplate = labelTemplate;
            lblQuinta.CustomTemplate = labelTemplate;
            lblSexta.CustomTemplate = labelTemplate;
            lblSabado.CustomTemplate = labelTemplate;   
            lblTurma.CustomTemplate = labelTemplate;

            Styler.ForceApply(lblDatas);
            Styler.ForceApply(lblSegunda);
            Styler.ForceApply(lblTerca);
            Styler.ForceApply(lblQuarta);
            Styler.ForceApply(lblQuinta);
            Styler.ForceApply(lblSexta);
            Styler.ForceApply(lblSabado);
            Styler.ForceApply(lblTurma);
        }

        /// <summary>
        /// Only the six per-day add buttons; the top-row buttons are styled by
        /// StylebuttonWeekChangeWith or not at all.
        /// </summary>
        public void StyleHeaderButtonsWith(string buttonTemplate)
        {          
            btnAddEventoSegunda.CustomTemplate = buttonTemplate;
            btnAddEventoTerca.CustomTemplate = buttonTemplate;
            btnAddEventoQuarta.CustomTemplate = buttonTemplate;
            btnAddEventoQuinta.CustomTemplate = buttonTemplate;
            btnAddEventoSexta.CustomTemplate = buttonTemplate;
            btnAddEventoSabado.CustomTemplate = buttonTemplate;

            Styler.ForceApply(btnAddEventoSegunda);
            Styler.ForceApply(btnAddEventoTerca);
            Styler.ForceApply(btnAddEventoQuarta);
            Styler.ForceApply(btnAddEventoQuinta);
            Styler.ForceApply(btnAddEventoSexta);
            Styler.ForceApply(btnAddEventoSabado);

        }
        #endregion        

        #region load form and init values
        private System.ComponentModel.IContainer components = null;

        public ScheduleManager()
            : base()
        {
            // Builds the child controls and wires their events. Widths are fixed later in
            // MenuHorario_Load, which needs Parent.
            InitializeComponent();
        }

        private void MenuHorario_Load(object sender, EventArgs e)
        {
            #region Width Adjustments
            int _hourScheduleWidth = 54;
            // Monday's panel carries the left offset for the hour column, so the day columns start
            // after it.
            fpnlSegunda.Margin = new Padding(_hourScheduleWidth, 0, 0, 0);

            int fpnlControlWidth = GetColumnWidth();

            // The calendar is made wider than the parent by one column, less the scroll allowance.
            // With a parent 851 wide and a column of 122, that is 851 + 122 - 22 = 951.
            if (this.Parent != null)
                calendario.Width = this.Parent.Width + fpnlControlWidth - _scroll;


            //calculos para que os calendarios nas flowlayoutpanels fiquem alinhados
            //os valores correspondem ao width e padding de cada control na flowlayoutpanel

            SetHeaderWidth(fpnlControlWidth);

            // The tags must be set before any menu click, because calendario_MenuClick picks its
            // action from them.
            SetContextMenuItemsSomeValues();

            // Swapping starts off unless a host already enabled it; the "Cambio" entry follows that setting.
            cmSource.Visible = _DragDrop; 
            #endregion
        }

        /// <summary>
        /// Stores an Accao value in each menu item's Tag. Items with no tag fall back to
        /// Accao.Outro in calendario_MenuClick.
        /// </summary>
        void SetContextMenuItemsSomeValues()
        {
            // atribuir accao do contextmenu
            cmDetalhes.Tag = Accao.Detalhes;
            cmEditar.Tag = Accao.Editar;
            cmEliminar.Tag = Accao.Eliminar;
            cmSource.Tag = Accao.Drag;
            cmTarget.Tag = Accao.Drop;
            cmSourceTo.Tag = Accao.DragToWindow;
        }

        /// <summary>
        /// cmSourceTo gets no icon here.
        /// </summary>
        public void SetIconsToContextMenuItems(AssemblyResourceHandle edit, AssemblyResourceHandle del, AssemblyResourceHandle detail, AssemblyResourceHandle from, AssemblyResourceHandle to)
        {
            cmEditar.Icon = edit;
            cmEliminar.Icon = del;
            cmDetalhes.Icon = detail;
            cmSource.Icon = from;
            cmTarget.Icon = to;
        }

        #endregion

        #region Setters for data outside the user control
        public void SetTurma(string turma)
        {
            lblTurma.Text = turma;
        }

        /// <summary>
        /// Only the date part is used later, through DataForaDosLimites.
        /// </summary>
        public void SetDataInicial(DateTime inicio)
        {
            _dataMinima = inicio;
        }

        public void SetDataFinal(DateTime fim)
        {
            _dataMaxima = fim;
        }

        public void GoToWorkStartHour()
        {
            spnlCalendario.ScrollVerticallyTo(8 * 34);
        }

        /// <summary>
        /// Whether to allow drag drop or not
        /// </summary>
        /// <param name="allow">true to activate</param>
        /// <param name="autoChangeEvent">true to automatically change the events after Drop also</param>
        /// <param name="action">optional action when the Drop action occured </param>
        public void AllowDragDrop(bool allow, bool autoChangeEvent = false, Action<ScheduleBoxEvent, ScheduleBoxEvent> action = null)
        {
            cmSource.Visible = allow;  //for single SourceTo only

            // This takes effect for the next Dragged or Dropped call. A swap already in progress
            // is not cancelled here.
            _DragDrop = allow;
            _AutoChangeEvent = autoChangeEvent;
            _actionToDragDrop = action;
        }

        /// <summary>
        /// Read-only mode that keeps the six per-day add buttons visible while hiding every other
        /// button.
        /// </summary>
        public void SetReadOnlyPre(bool allowEventDoubleClick = false)
        {
            _ReadOnlyMode = true;

            List<string> ignoreList = new List<string>();
            ignoreList.Add(btnAddEventoSegunda.Name);
            ignoreList.Add(btnAddEventoTerca.Name);
            ignoreList.Add(btnAddEventoQuarta.Name);
            ignoreList.Add(btnAddEventoQuinta.Name);
            ignoreList.Add(btnAddEventoSexta.Name);
            ignoreList.Add(btnAddEventoSabado.Name);

            // Hiding is recursive and also catches the week arrows, so they are shown again just
            // below.
            this.HideButtons(this, ignoreList);
            btnWeekBefore.Show();
            btnWeekAfter.Show();

            // With allowEventDoubleClick true, both handlers stay attached and the menu still
            // works.
            if (allowEventDoubleClick)
                return;

            //impedir abrir menu
            calendario.EventDoubleClick -= new ScheduleBox.ScheduleBoxEventHandler(calendario_EventDoubleClick);
            // Removing with a new delegate works because delegates compare by target and method. A
            // second call finds nothing to remove and has no effect.
            calendario.MenuClick -= new MenuEventHandler(calendario_MenuClick);

        }

        public void SetReadOnly(bool allowEventDoubleClick = false)
        {
            _ReadOnlyMode = true;

            // Unlike SetReadOnlyPre, nothing is exempt, so the per-day add buttons disappear too.
            this.HideButtons(this);
            //fix calendar width again to sizes of remaining controls
            this.SetHeaderWidthAfterHideButtons();

            //deixar os botoes de mudar de semana
            btnWeekBefore.Show();
            btnWeekAfter.Show();

            if (allowEventDoubleClick)
                return;

            //impedir abrir menu
            calendario.EventDoubleClick -= new ScheduleBox.ScheduleBoxEventHandler(calendario_EventDoubleClick);
            calendario.MenuClick -= new MenuEventHandler(calendario_MenuClick);
        }

        public void SetButtonTemposVisibilityTo(bool visibleValue)
        {
            btnTempos.Visible = visibleValue;
        }

        public void SetButtonWeekDeleteVisibilityTo(bool visibleValue)
        {
            btnWeekDel.Visible = visibleValue;
        }

        /// <summary>
        /// Define a segunda-feira a ser utilizada, e preencher os labels com as datas de cada dia
        /// </summary>
        public void SetMonday(DateTime value, bool yyyy = true)
        {
            // Any date is first moved to its week's Monday, so passing a Wednesday shows the same
            // week.
            DateTime monday = GetMonday(value);

            DateTime saturday = monday.AddDays(5);

            //datas dos dias de segunda a sabado
            SetIndividualDate(lblSegunda, btnAddEventoSegunda, monday, yyyy);
            // Each call also writes that day's date into its add button's Tag, which
            // btnAddEvento_Click and GetMonday read back.
            SetIndividualDate(lblTerca, btnAddEventoTerca, monday.AddDays(1), yyyy);
            SetIndividualDate(lblQuarta, btnAddEventoQuarta, monday.AddDays(2), yyyy);
            SetIndividualDate(lblQuinta, btnAddEventoQuinta, monday.AddDays(3), yyyy);
            SetIndividualDate(lblSexta, btnAddEventoSexta, monday.AddDays(4), yyyy);
            SetIndividualDate(lblSabado, btnAddEventoSabado, saturday, yyyy);

            //data da semana
            lblDatas.Text = lblDatas.Tag.ToString().FormatWith(monday.ToShortDateString(), saturday.ToShortDateString());

            // Keeps the calendar's displayed week in line with the header labels.
            calendario.FirstDate = monday;
        }

        /// <summary>
        /// Preenche dia/mês/ano nas etiquetas
        /// </summary>
        void SetIndividualDate(Label lbl, Button btn, DateTime value, bool yyyy)
        {
            //dd-mm-yyyy
            string day = value.Day.ToString().PadLeft(2, Convert.ToChar("0"));
            // Day and month are padded to two digits, so 5 becomes "05".
            string month = value.Month.ToString().PadLeft(2, Convert.ToChar("0"));
            string year = value.Year.ToString().PadLeft(4, Convert.ToChar("0"));
            // With yyyy false, only the last two of the four year digits are kept.
            if (yyyy == false)
            {
                //dd-mm-yy
                year = value.Year.ToString().Substring(2, 2);
            }

            // The label shows the weekday name on one line and the dd-mm-yy or dd-mm-yyyy date on
            // the next.
            string label = value.WeekDayPortuguese() + Environment.NewLine + "{0}-{1}-{2}".FormatWith(day, month, year);

            lbl.Text = label;
            btn.Tag = value;
        }        

        /// <summary>
        /// _eventSource is not reset here. A later UndoDrag therefore finds a source but no saved
        /// menus, and only clears the source.
        /// </summary>
        public void CleanEvents()
        {
            _customContextMenu = null;
            calendario.Events.Clear();
            calendario.Update();
        }

        public ScheduleBoxEvent AddEvent(string strSubject, DateTime objStart, DateTime objEnd, object objTag = null, ContextMenu objCMenu = null)
        {
            // One second is taken off the end, so an event from 09:00 to 10:00 is stored as ending
            // at 09:59:59.
            var Event = calendario.Events.Add(strSubject, objStart, objEnd.AddSeconds(-1));
           
            if (objTag != null)
            {
                Event.Tag = objTag;
            }

            // An explicit menu always wins. Otherwise cmCalendario is attached only outside
            // read-only mode, so read-only events added without a menu have none.
            if (objCMenu == null && !_ReadOnlyMode)
            {
                Event.ContextMenu = cmCalendario;
            }
            else if (objCMenu != null)
            {
                Event.ContextMenu = objCMenu;
            }

            return Event;
        }

        public void RemoveContextMenu(ScheduleBoxEvent evento)
        {
            evento.ContextMenu = null;
        }

        public void SetEventBackgroundColor(ScheduleBoxEvent evento, Color color)
        {
            evento.BackgroundColor = color;
        }

        #endregion

        #region custom actions to fire on drag drop copy etc
        public void SetHandlerToEventDoubleClick(Action<ScheduleBoxEvent> action)
        {
            this._actionToEventDoubleClick = action;
        }

        public void SetHandlerToEventClick(Action<ScheduleBoxEvent> action)
        {
            this._actionToEventClick = action;
        }

        public void SetHandlerToMenuClickDetails(Action<ScheduleBoxEvent> action)
        {
            this._actionToMenuClickDetails = action;
        }

        public void SetHandlerToMenuClickEdit(Action<ScheduleBoxEvent> action)
        {
            this._actionToMenuClickEdit = action;
        }

        public void SetHandlerToMenuClickDelete(Action<ScheduleBoxEvent> action)
        {
            this._actionToMenuClickDelete = action;
        }

        public void SetHandlerToMenuClick(Action<ScheduleBoxEvent> action)
        {
            this._actionToMenuClickOther = action;
        }

        public void SetHandlerWeekChanged(Action<DateTime> action)
        {
            this._actionToWeekChanged = action;
        }

        /// <summary>
        /// Segunda-Feira que pertence à semana para evento marcado, que este então podera ser inserido nessa semana
        /// </summary>
        public void SetHandlerToAddButton(Action<DateTime> action)
        {
            // The callback receives the week's Monday from btnAdd or the exact day from a per-day
            // button.
            this._actionToAddButton = action;
        }

        public void SetHandlerToCopyWeeks(Action action)
        {
            this._actionToCopyWeeks = action;
        }

        public void SetHandlerToCopyAlternateWeeks(Action action)
        {
            this._actionToCopyAlternateWeeks = action;
        }

        public void SetHandlerToEditSchoolTimes(Action action)
        {
            this._actionToEditSchoolTimes = action;
        }

        public void SetHandlerToDragToWindow(Action<ScheduleBoxEvent> action)
        {
            this._actionToMenuClickDragToWindow = action;
        }
        #endregion

        #region innermost events
        /// <summary>
        /// Segunda-Feira que pertence à Semana/Header Selecionada
        /// </summary>
        public DateTime GetMonday()
        {
            // Reads back the Monday that SetMonday stored, through its string form. Before
            // SetMonday runs, or if IsDate rejects the text, it falls back to the current week's
            // Monday.
            if (btnAddEventoSegunda.Tag != null)
            {
                string guard = btnAddEventoSegunda.Tag.ToString();
                if (guard.IsDate())
                {
                    return DateTime.Parse(guard);
                }
            }

            return GetMonday(DateTime.Now);
        }

        /// <summary>
        /// Sabado que pertence à Semana/Header Selecionada
        /// </summary>
        public DateTime GetSaturday()
        {
            return GetMonday().AddDays(5);
        }

        void btnWeekAfter_Click(object sender, EventArgs e)
        {
            UndoDrag();
            DateTime newMonday = GetMonday().AddDays(7);

            List<DateTime> list = newMonday.GetWeekDates();
            // Counts the dates of the new week that lie outside the allowed range. Navigation is
            // refused only when exactly six of them are outside.
            var guard = list.Where(x => DataForaDosLimites(x));

            //so apanha situacoes vazias
            if (guard.Count() == _columns)
            {
                DisplayMessage("Has alcanzado el límite máximo.");
                return;
            }

            // Nothing here moves the display. The callback gets the new Monday and is left to load
            // events and call SetMonday.
            _actionToWeekChanged(newMonday);
        }

        void btnWeekBefore_Click(object sender, EventArgs e)
        {
            UndoDrag();
            // Same rule as the forward arrow, seven days back.
            DateTime newMonday = GetMonday().AddDays(-7);

            List<DateTime> list = newMonday.GetWeekDates();
            var guard = list.Where(x => DataForaDosLimites(x));

            //so apanha situacoes vazias
            if (guard.Count() == _columns)
            {
                DisplayMessage("Has alcanzado el límite máximo.");
                return;
            }

            _actionToWeekChanged(newMonday);
        }

        public bool DataForaDosLimites(DateTime data)
        {
            // Only date parts are compared, so the time of day on either side never matters.
            return !data.Date.IsBetween(_dataMinima.Date, _dataMaxima.Date);
        }

        /// <summary>
        /// Returns the monday of the week the given date belongs to
        /// </summary>
        DateTime GetMonday(DateTime value)
        {
            // First throws InvalidOperationException if the week list holds no Monday.
            return value.GetWeekDates().First(x => x.DayOfWeek == DayOfWeek.Monday);
        }

        void lblDatas_Click(object sender, EventArgs e)
        {
            UndoDrag();
            // Passes this week's Saturday to ChooseDateToNavigateTo, which does nothing unless a
            // subclass overrides it.
            ChooseDateToNavigateTo(GetSaturday());
        }

        void calendario_EventClick(object sender, ScheduleBox.ScheduleBoxEventArgs e)
        {
            // Any click on an event abandons a pending swap before the host is told.
            UndoDrag();
            if (_actionToEventClick == null)
                return;
            _actionToEventClick(e.Event);
        }

        void calendario_EventDoubleClick(object sender, ScheduleBox.ScheduleBoxEventArgs e)
        {
            UndoDrag();
            if (_actionToEventDoubleClick == null)
                return;
            _actionToEventDoubleClick(e.Event);
        }


        /// <summary>
        /// Action stored in each menu item's Tag. Outro is never assigned to an item; it is the
        /// default when a Tag is null.
        /// </summary>
        enum Accao
        {
            Detalhes,
            Editar,
            Eliminar,
            Outro,
            Drag,
            Drop,
            DragToWindow
        }

        private void MenuHorario_Disposed(object sender, System.EventArgs e)
        {
            // Drops every host callback, so a disposed control no longer holds the host's
            // delegates.
            _actionToEventDoubleClick = null;
            _actionToEventClick = null;
            _actionToWeekChanged = null;
            _actionToMenuClickDetails = null;
            _actionToMenuClickEdit = null;
            _actionToMenuClickDelete = null;
            _actionToMenuClickOther = null;
            _actionToAddButton = null;
            _actionToCopyWeeks = null;
            _actionToCopyAlternateWeeks = null;
            _actionToDragDrop = null;
            _actionToEditSchoolTimes = null;
            _actionToMenuClickDragToWindow = null;
        }

        void calendario_MenuClick(object objSource, MenuItemEventArgs objArgs)
        {
            Accao accao = Accao.Outro;

            // Items with no Tag take the Outro branch and go to the other-menu callback.
            if (objArgs.MenuItem.Tag != null)
                accao = (Accao)objArgs.MenuItem.Tag;

            // The clicked menu's owner is the event whose menu was opened.
            var evento = (ScheduleBoxEvent)objArgs.Member;

            switch (accao)
            {
                case Accao.Detalhes:
                    UndoDrag();
                    _actionToMenuClickDetails(evento);
                    break;

                case Accao.Editar:
                    UndoDrag();
                    _actionToMenuClickEdit(evento);
                    break;

                case Accao.Eliminar:
                    UndoDrag();
                    // A subclass can override CanDeleteEvent; by default it refuses only in
                    // read-only mode.
                    if (!CanDeleteEvent(evento))
                        return;

                    if (_actionToMenuClickDelete != null)
                        _actionToMenuClickDelete(evento);
                    break;

                // Drag and Drop skip UndoDrag here: Dragged clears any older swap itself, and
                // Dropped still needs the stored source.
                case Accao.Drag:
                    this.Dragged(evento);
                    break;

                case Accao.Drop:
                    this.Dropped(evento);
                    break;

                // A pending swap is left as it is for this action.
                case Accao.DragToWindow:
                    if (_actionToMenuClickDragToWindow != null)
                        _actionToMenuClickDragToWindow(evento);
                    break;

                default:
                    UndoDrag();
                    _actionToMenuClickOther(evento);
                    break;
            }

        }

        void Dragged(ScheduleBoxEvent evento)
        {
            if (!_DragDrop)
                return;

            // A swap needs at least two events. With fewer, the message is shown and nothing
            // changes.
            if (calendario.Events.Count < 2)
            {
                this.DisplayMessage("No hay clases esta semana a cambio.");
                return;
            }

            // Clears any earlier swap, restoring its saved menus, before a new snapshot is taken.
            UndoDrag();

            _eventSource = evento; //remember value        
            _customContextMenu = new Dictionary<string, ContextMenu>(); //nice dictionary to store all old values

            //repor contextmenu para drop
            foreach (ScheduleBoxEvent evt in calendario.Events)
            {
                //store context menu
                _customContextMenu[evt.ID] = evt.ContextMenu;

                // The source keeps its own menu. Every other event gets cmDrop, whose only item is
                // tagged Drop, so the next pick names the target. Duplicate IDs would overwrite
                // one another's saved entry.
                if (evt.ID == _eventSource.ID)
                    continue;

                evt.ContextMenu = cmDrop;
            }
        }

        void Dropped(ScheduleBoxEvent evento)
        {
            if (!_DragDrop)
                return;

            // The callback runs before any time exchange, so it sees both events' original times.
            if (_actionToDragDrop != null)
                _actionToDragDrop(_eventSource, evento);

            //change start and end values if asked for
            if (_AutoChangeEvent)
            {
                // Example: a source at 08:00–09:00 and a target at 10:00–11:00 become 10:00–11:00
                // and 08:00–09:00.
                DateTime objStart = _eventSource.Start;
                DateTime objEnd = _eventSource.End;

                _eventSource.Start = evento.Start;
                _eventSource.End = evento.End;

                evento.Start = objStart;
                evento.End = objEnd;
            }

            UndoDrag();
        }

        void UndoDrag()
        {
            if (_eventSource == null)
                return;

            _eventSource = null;

            // The source is cleared even when no menus were saved.
            if (_customContextMenu == null)
                return;

            //repor contextmenu normal
            foreach (ScheduleBoxEvent evt in calendario.Events)
            {
                // Every event shown must have been there when Dragged took the snapshot, because
                // the indexer throws KeyNotFoundException for an unknown ID.
                evt.ContextMenu = _customContextMenu[evt.ID];
            }

            _customContextMenu = null;
        }

        void btnAdd_Click(object sender, EventArgs e)
        {
            UndoDrag();

            if (_actionToAddButton == null)
                return;
            this._actionToAddButton(GetMonday());
        }

        void btnAddEvento_Click(object sender, EventArgs e)
        {
            UndoDrag();

            if (_actionToAddButton == null)
                return;

            Button btn = (Button)sender;
            // The Tag is set by SetMonday; before SetMonday has run it is null and this cast
            // throws.
            this._actionToAddButton((DateTime)btn.Tag);
        }

        void btnCopiar_Click(object sender, EventArgs e)
        {
            UndoDrag();
            DisplayAskToCopySchedule();
        }

        void btnWeekDel_Click(object sender, EventArgs e)
        {
            UndoDrag();

            // Returns early only when read-only mode is on and the button is hidden; otherwise the
            // confirmation runs.
            if (_ReadOnlyMode && !btnWeekDel.Visible)
                return;

            DisplayAskMessageToWeekDelButton();
        }

        void btnTempos_Click(object sender, EventArgs e)
        {
            // This does not call UndoDrag, so a pending swap survives.
            if (_actionToEditSchoolTimes == null)
                return;

            this._actionToEditSchoolTimes();

        }
        #endregion

        #region virtual methods
        public virtual bool CanDeleteEvent(ScheduleBoxEvent evento)
        {
            return !_ReadOnlyMode;
        }

         /// <summary>
         /// These base implementations are empty. Without overrides, the messages, the date chooser
         /// and the week-delete confirmation do nothing.
         /// </summary>
         public virtual void DisplayAskMessageWithTwoAnswers(string msg, string subject, string optionOne, Action optionOneAction, string optionTwo, Action optionTwoAction)
        {
        }

        public virtual void DisplayMessage(string msg)
        {
        }

        public virtual void ChooseDateToNavigateTo(DateTime date)
        {
        }

        public virtual void DisplayAskMessageToWeekDelButton()
        {
        }

        public virtual void DisplayAskToCopySchedule()
        {
            // The text names _dataMaxima as the end date of the copy.
            var msg = "Usted desea copiar el programa actual hasta {0}?\r\n".FormatWith(_dataMaxima.ToShortDateString())
                + "Puede cambiar las semanas para copiar.\r\n\r\n"
                + "Obs. Esto puede tomar como los días que faltan.";

            // The first answer runs the alternate-weeks callback and the second runs the copy-all
            // callback. Each is passed as registered, possibly null.
            this.DisplayAskMessageWithTwoAnswers(msg, "Horario de copia", "Semanas alternas", _actionToCopyAlternateWeeks, "Todo", _actionToCopyWeeks);
        }

        public void TrySetChoosenData(DateTime date)
        {
            // Unlike the arrows, only the given date itself is checked, and it is passed on as
            // given, not moved to its Monday.
            if (DataForaDosLimites(date))
            {
                DisplayMessage("La fecha seleccionada debe estar entre {0} e {1}."
                    .FormatWith(_dataMinima.To_ddmmyyyy_ZeroPadded(), _dataMaxima.To_ddmmyyyy_ZeroPadded()));
                return;
            }

            _actionToWeekChanged(date);
        }
        #endregion

        #region Non Modified generated shit
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer container is disposed only when disposing is true; the base is always
            // disposed.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Gizmox Component Description Helper

        /// <summary> 
        /// Required method for Gizmox Visual Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lblTurma = new global::Gizmox.WebGUI.Forms.Label();
            this.lblDatas = new global::Gizmox.WebGUI.Forms.Label();
            this.btnCopiar = new global::Gizmox.WebGUI.Forms.Button();
            this.btnWeekDel = new global::Gizmox.WebGUI.Forms.Button();
            this.btnAdd = new global::Gizmox.WebGUI.Forms.Button();
            this.btnWeekAfter = new global::Gizmox.WebGUI.Forms.Button();
            this.btnWeekBefore = new global::Gizmox.WebGUI.Forms.Button();
            this.lblSegunda = new global::Gizmox.WebGUI.Forms.Label();
            this.btnAddEventoSegunda = new global::Gizmox.WebGUI.Forms.Button();
            this.lblSabado = new global::Gizmox.WebGUI.Forms.Label();
            this.lblSexta = new global::Gizmox.WebGUI.Forms.Label();
            this.lblTerca = new global::Gizmox.WebGUI.Forms.Label();
            this.lblQuinta = new global::Gizmox.WebGUI.Forms.Label();
            this.lblQuarta = new global::Gizmox.WebGUI.Forms.Label();
            this.btnAddEventoSabado = new global::Gizmox.WebGUI.Forms.Button();
            this.btnAddEventoSexta = new global::Gizmox.WebGUI.Forms.Button();
            this.btnAddEventoQuarta = new global::Gizmox.WebGUI.Forms.Button();
            this.btnAddEventoQuinta = new global::Gizmox.WebGUI.Forms.Button();
            this.btnAddEventoTerca = new global::Gizmox.WebGUI.Forms.Button();
            this.btnTempos = new global::Gizmox.WebGUI.Forms.Button();
            this.fpnlHeader = new global::Gizmox.WebGUI.Forms.FlowLayoutPanel();
            this.fpnlSegunda = new global::Gizmox.WebGUI.Forms.FlowLayoutPanel();
            this.fpnlTerca = new global::Gizmox.WebGUI.Forms.FlowLayoutPanel();
            this.fpnlQuarta = new global::Gizmox.WebGUI.Forms.FlowLayoutPanel();
            this.fpnlQuinta = new global::Gizmox.WebGUI.Forms.FlowLayoutPanel();
            this.fpnlSexta = new global::Gizmox.WebGUI.Forms.FlowLayoutPanel();
            this.fpnlSabado = new global::Gizmox.WebGUI.Forms.FlowLayoutPanel();
            this.calendario = new global::Gizmox.WebGUI.Forms.ScheduleBox();
            this.ToolTip1 = new global::Gizmox.WebGUI.Forms.ToolTip();
            this.cmCalendario = new global::Gizmox.WebGUI.Forms.ContextMenu();
            this.cmSource = new global::Gizmox.WebGUI.Forms.MenuItem();
            this.cmDetalhes = new global::Gizmox.WebGUI.Forms.MenuItem();
            this.cmEditar = new global::Gizmox.WebGUI.Forms.MenuItem();
            this.cmEliminar = new global::Gizmox.WebGUI.Forms.MenuItem();
            this.spnlCalendario = new MilaLia.Gizmox.ScrollablePanel();
            this.cmDrop = new global::Gizmox.WebGUI.Forms.ContextMenu();
            this.cmTarget = new global::Gizmox.WebGUI.Forms.MenuItem();
            this.cmSourceTo = new global::Gizmox.WebGUI.Forms.MenuItem();
            this.pnlCabecalho = new global::Gizmox.WebGUI.Forms.Panel();
            this.pnlCabecalho.SuspendLayout();
            this.fpnlHeader.SuspendLayout();
            this.fpnlSegunda.SuspendLayout();
            this.fpnlTerca.SuspendLayout();
            this.fpnlQuarta.SuspendLayout();
            this.fpnlQuinta.SuspendLayout();
            this.fpnlSexta.SuspendLayout();
            this.fpnlSabado.SuspendLayout();
            this.spnlCalendario.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlCabecalho
            // 
            this.pnlCabecalho.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.pnlCabecalho.BackColor = System.Drawing.Color.FromArgb(192, 192, 255);
            this.pnlCabecalho.Controls.Add(this.lblDatas);
            this.pnlCabecalho.Controls.Add(this.btnCopiar);
            this.pnlCabecalho.Controls.Add(this.btnWeekDel);
            this.pnlCabecalho.Controls.Add(this.btnAdd);
            this.pnlCabecalho.Controls.Add(this.lblTurma);
            this.pnlCabecalho.Controls.Add(this.btnWeekAfter);
            this.pnlCabecalho.Controls.Add(this.btnWeekBefore);
            this.pnlCabecalho.Controls.Add(this.btnTempos);
            this.pnlCabecalho.Location = new System.Drawing.Point(5, 5);
            this.pnlCabecalho.Name = "pnlCabecalho";
            this.pnlCabecalho.Size = new System.Drawing.Size(841, 34);
            this.pnlCabecalho.TabIndex = 0;
            // 
            // lblTurma
            // 
            this.lblTurma.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTurma.ForeColor = System.Drawing.Color.Blue;
            this.lblTurma.Location = new System.Drawing.Point(75, 7);
            this.lblTurma.Name = "lblTurma";
            this.lblTurma.Size = new System.Drawing.Size(150, 23);
            this.lblTurma.TabIndex = 5;
            this.lblTurma.Text = "__";
            this.lblTurma.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblDatas
            // 
            this.lblDatas.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.lblDatas.Cursor = global::Gizmox.WebGUI.Forms.Cursors.Hand;
            this.lblDatas.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblDatas.ForeColor = System.Drawing.Color.Blue;
            this.lblDatas.Location = new System.Drawing.Point(76, 7);
            this.lblDatas.Margin = new global::Gizmox.WebGUI.Forms.Padding(15, 0, 0, 0);
            this.lblDatas.Name = "lblDatas";
            this.lblDatas.Size = new System.Drawing.Size(640, 23);
            this.lblDatas.TabIndex = 0;
            this.lblDatas.Tag = "Semana del {0} hasta {1}";
            this.lblDatas.Text = "Semana del __-__-____ hasta __-__-____";
            this.lblDatas.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblDatas.Click += new System.EventHandler(this.lblDatas_Click);
            // 
            // btnCopiar
            // 
            this.btnCopiar.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.btnCopiar.BackColor = System.Drawing.Color.White;
            this.btnCopiar.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnCopiar.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnCopiar.ForeColor = System.Drawing.Color.Blue;
            this.btnCopiar.Location = new System.Drawing.Point(788, 6);
            this.btnCopiar.Name = "btnCopiar";
            this.btnCopiar.Size = new System.Drawing.Size(23, 25);
            this.btnCopiar.TabIndex = 1;
            this.btnCopiar.Text = "C";
            this.btnCopiar.Click += new System.EventHandler(this.btnCopiar_Click);
            this.ToolTip1.SetToolTip(this.btnCopiar, "Copiar el horario actual hasta el final del año escolar");
            // 
            // btnWeekDel
            // 
            this.btnWeekDel.BackColor = System.Drawing.Color.White;
            this.btnWeekDel.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnWeekDel.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnWeekDel.ForeColor = System.Drawing.Color.Blue;
            this.btnWeekDel.Location = new System.Drawing.Point(38, 6);
            this.btnWeekDel.Name = "btnWeekDel";
            this.btnWeekDel.Size = new System.Drawing.Size(23, 25);
            this.btnWeekDel.TabIndex = 0;
            this.btnWeekDel.Text = "X";
            this.btnWeekDel.Click += new System.EventHandler(this.btnWeekDel_Click);
            this.ToolTip1.SetToolTip(this.btnWeekDel, "Borrar dias completos");
            // 
            // btnAdd
            // 
            this.btnAdd.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.btnAdd.BackColor = System.Drawing.Color.White;
            this.btnAdd.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnAdd.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAdd.ForeColor = System.Drawing.Color.Blue;
            this.btnAdd.Location = new System.Drawing.Point(763, 6);
            this.btnAdd.Name = "btnAdd";
            this.btnAdd.Size = new System.Drawing.Size(23, 25);
            this.btnAdd.TabIndex = 1;
            this.btnAdd.Text = "+";
            this.btnAdd.Click += new System.EventHandler(this.btnAdd_Click);
            this.ToolTip1.SetToolTip(this.btnAdd, "Añadir evento");
            // 
            // btnWeekAfter
            // 
            this.btnWeekAfter.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.btnWeekAfter.BackColor = System.Drawing.Color.White;
            this.btnWeekAfter.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnWeekAfter.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnWeekAfter.ForeColor = System.Drawing.Color.Blue;
            this.btnWeekAfter.Location = new System.Drawing.Point(813, 6);
            this.btnWeekAfter.Name = "btnWeekAfter";
            this.btnWeekAfter.Size = new System.Drawing.Size(23, 25);
            this.btnWeekAfter.TabIndex = 1;
            this.btnWeekAfter.Text = "»";
            this.btnWeekAfter.Click += new System.EventHandler(this.btnWeekAfter_Click);
            this.ToolTip1.SetToolTip(this.btnWeekAfter, "La semana que viene");
            // 
            // btnWeekBefore
            // 
            this.btnWeekBefore.BackColor = System.Drawing.Color.White;
            this.btnWeekBefore.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnWeekBefore.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnWeekBefore.ForeColor = System.Drawing.Color.Blue;
            this.btnWeekBefore.Location = new System.Drawing.Point(13, 6);
            this.btnWeekBefore.Name = "btnWeekBefore";
            this.btnWeekBefore.Size = new System.Drawing.Size(23, 25);
            this.btnWeekBefore.TabIndex = 0;
            this.btnWeekBefore.Text = "«";
            this.btnWeekBefore.Click += new System.EventHandler(this.btnWeekBefore_Click);
            this.ToolTip1.SetToolTip(this.btnWeekBefore, "La semana anterior");
            // 
            // lblSegunda
            // 
            this.lblSegunda.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.lblSegunda.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSegunda.ForeColor = System.Drawing.Color.Blue;
            this.lblSegunda.Location = new System.Drawing.Point(35, 0);
            this.lblSegunda.Name = "lblSegunda";
            this.lblSegunda.Size = new System.Drawing.Size(58, 25);
            this.lblSegunda.TabIndex = 0;
            this.lblSegunda.Text = "...";
            this.lblSegunda.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnAddEventoSegunda
            // 
            this.btnAddEventoSegunda.BackColor = System.Drawing.Color.White;
            this.btnAddEventoSegunda.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnAddEventoSegunda.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAddEventoSegunda.ForeColor = System.Drawing.Color.Blue;
            this.btnAddEventoSegunda.Location = new System.Drawing.Point(93, 0);
            this.btnAddEventoSegunda.Name = "btnAddEventoSegunda";
            this.btnAddEventoSegunda.Size = new System.Drawing.Size(23, 25);
            this.btnAddEventoSegunda.TabIndex = 1;
            this.btnAddEventoSegunda.Text = "+";
            this.btnAddEventoSegunda.Click += new System.EventHandler(this.btnAddEvento_Click);
            // 
            // lblSabado
            // 
            this.lblSabado.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.lblSabado.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSabado.ForeColor = System.Drawing.Color.Blue;
            this.lblSabado.Location = new System.Drawing.Point(20, 0);
            this.lblSabado.Name = "lblSabado";
            this.lblSabado.Size = new System.Drawing.Size(73, 25);
            this.lblSabado.TabIndex = 0;
            this.lblSabado.Text = "...";
            this.lblSabado.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblSexta
            // 
            this.lblSexta.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.lblSexta.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblSexta.ForeColor = System.Drawing.Color.Blue;
            this.lblSexta.Location = new System.Drawing.Point(20, 0);
            this.lblSexta.Name = "lblSexta";
            this.lblSexta.Size = new System.Drawing.Size(73, 25);
            this.lblSexta.TabIndex = 0;
            this.lblSexta.Text = "...";
            this.lblSexta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblTerca
            // 
            this.lblTerca.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.lblTerca.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTerca.ForeColor = System.Drawing.Color.Blue;
            this.lblTerca.Location = new System.Drawing.Point(17, 0);
            this.lblTerca.Name = "lblTerca";
            this.lblTerca.Size = new System.Drawing.Size(76, 25);
            this.lblTerca.TabIndex = 0;
            this.lblTerca.Text = "...";
            this.lblTerca.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblQuinta
            // 
            this.lblQuinta.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.lblQuinta.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblQuinta.ForeColor = System.Drawing.Color.Blue;
            this.lblQuinta.Location = new System.Drawing.Point(20, 0);
            this.lblQuinta.Name = "lblQuinta";
            this.lblQuinta.Size = new System.Drawing.Size(73, 25);
            this.lblQuinta.TabIndex = 0;
            this.lblQuinta.Text = "...";
            this.lblQuinta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblQuarta
            // 
            this.lblQuarta.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.lblQuarta.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblQuarta.ForeColor = System.Drawing.Color.Blue;
            this.lblQuarta.Location = new System.Drawing.Point(38, 0);
            this.lblQuarta.Name = "lblQuarta";
            this.lblQuarta.Size = new System.Drawing.Size(55, 25);
            this.lblQuarta.TabIndex = 0;
            this.lblQuarta.Text = "...";
            this.lblQuarta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnAddEventoSabado
            // 
            this.btnAddEventoSabado.BackColor = System.Drawing.Color.White;
            this.btnAddEventoSabado.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnAddEventoSabado.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAddEventoSabado.ForeColor = System.Drawing.Color.Blue;
            this.btnAddEventoSabado.Location = new System.Drawing.Point(93, 0);
            this.btnAddEventoSabado.Name = "btnAddEventoSabado";
            this.btnAddEventoSabado.Size = new System.Drawing.Size(23, 25);
            this.btnAddEventoSabado.TabIndex = 1;
            this.btnAddEventoSabado.Text = "+";
            this.btnAddEventoSabado.Click += new System.EventHandler(this.btnAddEvento_Click);
            // 
            // btnAddEventoSexta
            // 
            this.btnAddEventoSexta.BackColor = System.Drawing.Color.White;
            this.btnAddEventoSexta.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnAddEventoSexta.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAddEventoSexta.ForeColor = System.Drawing.Color.Blue;
            this.btnAddEventoSexta.Location = new System.Drawing.Point(93, 0);
            this.btnAddEventoSexta.Name = "btnAddEventoSexta";
            this.btnAddEventoSexta.Size = new System.Drawing.Size(23, 25);
            this.btnAddEventoSexta.TabIndex = 1;
            this.btnAddEventoSexta.Text = "+";
            this.btnAddEventoSexta.Click += new System.EventHandler(this.btnAddEvento_Click);
            // 
            // btnAddEventoQuarta
            // 
            this.btnAddEventoQuarta.BackColor = System.Drawing.Color.White;
            this.btnAddEventoQuarta.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnAddEventoQuarta.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAddEventoQuarta.ForeColor = System.Drawing.Color.Blue;
            this.btnAddEventoQuarta.Location = new System.Drawing.Point(93, 0);
            this.btnAddEventoQuarta.Name = "btnAddEventoQuarta";
            this.btnAddEventoQuarta.Size = new System.Drawing.Size(23, 25);
            this.btnAddEventoQuarta.TabIndex = 1;
            this.btnAddEventoQuarta.Text = "+";
            this.btnAddEventoQuarta.Click += new System.EventHandler(this.btnAddEvento_Click);
            // 
            // btnAddEventoQuinta
            // 
            this.btnAddEventoQuinta.BackColor = System.Drawing.Color.White;
            this.btnAddEventoQuinta.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnAddEventoQuinta.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAddEventoQuinta.ForeColor = System.Drawing.Color.Blue;
            this.btnAddEventoQuinta.Location = new System.Drawing.Point(93, 0);
            this.btnAddEventoQuinta.Name = "btnAddEventoQuinta";
            this.btnAddEventoQuinta.Size = new System.Drawing.Size(23, 25);
            this.btnAddEventoQuinta.TabIndex = 1;
            this.btnAddEventoQuinta.Text = "+";
            this.btnAddEventoQuinta.Click += new System.EventHandler(this.btnAddEvento_Click);
            // 
            // btnAddEventoTerca
            // 
            this.btnAddEventoTerca.BackColor = System.Drawing.Color.White;
            this.btnAddEventoTerca.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnAddEventoTerca.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnAddEventoTerca.ForeColor = System.Drawing.Color.Blue;
            this.btnAddEventoTerca.Location = new System.Drawing.Point(93, 0);
            this.btnAddEventoTerca.Name = "btnAddEventoTerca";
            this.btnAddEventoTerca.Size = new System.Drawing.Size(23, 25);
            this.btnAddEventoTerca.TabIndex = 1;
            this.btnAddEventoTerca.Text = "+";
            this.btnAddEventoTerca.Click += new System.EventHandler(this.btnAddEvento_Click);
            // 
            // btnTempos
            // 
            this.btnTempos.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.btnTempos.BackColor = System.Drawing.Color.White;
            this.btnTempos.BackgroundImageLayout = global::Gizmox.WebGUI.Forms.ImageLayout.Center;
            this.btnTempos.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnTempos.ForeColor = System.Drawing.Color.Blue;
            this.btnTempos.Location = new System.Drawing.Point(730, 6);
            this.btnTempos.Name = "btnTempos";
            this.btnTempos.Size = new System.Drawing.Size(23, 25);
            this.btnTempos.TabIndex = 0;
            this.btnTempos.Text = "T";
            this.btnTempos.Click += new System.EventHandler(this.btnTempos_Click);
            this.ToolTip1.SetToolTip(this.btnTempos, "Edite tiempos");
            // 
            // fpnlHeader
            // 
            this.fpnlHeader.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.fpnlHeader.BackColor = System.Drawing.Color.White;
            this.fpnlHeader.BorderColor = new global::Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White);
            this.fpnlHeader.Controls.Add(this.fpnlSegunda);
            this.fpnlHeader.Controls.Add(this.fpnlTerca);
            this.fpnlHeader.Controls.Add(this.fpnlQuarta);
            this.fpnlHeader.Controls.Add(this.fpnlQuinta);
            this.fpnlHeader.Controls.Add(this.fpnlSexta);
            this.fpnlHeader.Controls.Add(this.fpnlSabado);
            this.fpnlHeader.Location = new System.Drawing.Point(5, 45);
            this.fpnlHeader.Name = "fpnlHeader";
            this.fpnlHeader.Size = new System.Drawing.Size(825, 35);
            this.fpnlHeader.TabIndex = 0;
            this.fpnlHeader.WrapContents = false;
            // 
            // fpnlSegunda
            // 
            this.fpnlSegunda.BackColor = System.Drawing.Color.White;
            this.fpnlSegunda.Controls.Add(this.btnAddEventoSegunda);
            this.fpnlSegunda.Controls.Add(this.lblSegunda);
            this.fpnlSegunda.FlowDirection = global::Gizmox.WebGUI.Forms.FlowDirection.LeftToRight;
            this.fpnlSegunda.Location = new System.Drawing.Point(47, 0);
            this.fpnlSegunda.Margin = new global::Gizmox.WebGUI.Forms.Padding(47, 0, 0, 0);
            this.fpnlSegunda.Name = "fpnlSegunda";
            this.fpnlSegunda.Size = new System.Drawing.Size(116, 35);
            this.fpnlSegunda.TabIndex = 0;
            // 
            // fpnlTerca
            // 
            this.fpnlTerca.BackColor = System.Drawing.Color.White;
            this.fpnlTerca.Controls.Add(this.btnAddEventoTerca);
            this.fpnlTerca.Controls.Add(this.lblTerca);
            this.fpnlTerca.FlowDirection = global::Gizmox.WebGUI.Forms.FlowDirection.LeftToRight;
            this.fpnlTerca.Location = new System.Drawing.Point(170, 0);
            this.fpnlTerca.Margin = new global::Gizmox.WebGUI.Forms.Padding(7, 0, 0, 0);
            this.fpnlTerca.Name = "fpnlTerca";
            this.fpnlTerca.Size = new System.Drawing.Size(116, 35);
            this.fpnlTerca.TabIndex = 0;
            // 
            // fpnlQuarta
            // 
            this.fpnlQuarta.BackColor = System.Drawing.Color.White;
            this.fpnlQuarta.Controls.Add(this.btnAddEventoQuarta);
            this.fpnlQuarta.Controls.Add(this.lblQuarta);
            this.fpnlQuarta.FlowDirection = global::Gizmox.WebGUI.Forms.FlowDirection.LeftToRight;
            this.fpnlQuarta.Location = new System.Drawing.Point(293, 0);
            this.fpnlQuarta.Margin = new global::Gizmox.WebGUI.Forms.Padding(7, 0, 0, 0);
            this.fpnlQuarta.Name = "fpnlQuarta";
            this.fpnlQuarta.Size = new System.Drawing.Size(116, 35);
            this.fpnlQuarta.TabIndex = 0;
            // 
            // fpnlQuinta
            // 
            this.fpnlQuinta.BackColor = System.Drawing.Color.White;
            this.fpnlQuinta.Controls.Add(this.btnAddEventoQuinta);
            this.fpnlQuinta.Controls.Add(this.lblQuinta);
            this.fpnlQuinta.FlowDirection = global::Gizmox.WebGUI.Forms.FlowDirection.LeftToRight;
            this.fpnlQuinta.Location = new System.Drawing.Point(416, 0);
            this.fpnlQuinta.Margin = new global::Gizmox.WebGUI.Forms.Padding(7, 0, 0, 0);
            this.fpnlQuinta.Name = "fpnlQuinta";
            this.fpnlQuinta.Size = new System.Drawing.Size(116, 35);
            this.fpnlQuinta.TabIndex = 0;
            // 
            // fpnlSexta
            // 
            this.fpnlSexta.BackColor = System.Drawing.Color.White;
            this.fpnlSexta.Controls.Add(this.btnAddEventoSexta);
            this.fpnlSexta.Controls.Add(this.lblSexta);
            this.fpnlSexta.FlowDirection = global::Gizmox.WebGUI.Forms.FlowDirection.LeftToRight;
            this.fpnlSexta.Location = new System.Drawing.Point(539, 0);
            this.fpnlSexta.Margin = new global::Gizmox.WebGUI.Forms.Padding(7, 0, 0, 0);
            this.fpnlSexta.Name = "fpnlSexta";
            this.fpnlSexta.Size = new System.Drawing.Size(116, 35);
            this.fpnlSexta.TabIndex = 0;
            // 
            // fpnlSabado
            // 
            this.fpnlSabado.BackColor = System.Drawing.Color.White;
            this.fpnlSabado.Controls.Add(this.btnAddEventoSabado);
            this.fpnlSabado.Controls.Add(this.lblSabado);
            this.fpnlSabado.FlowDirection = global::Gizmox.WebGUI.Forms.FlowDirection.LeftToRight;
            this.fpnlSabado.Location = new System.Drawing.Point(662, 0);
            this.fpnlSabado.Margin = new global::Gizmox.WebGUI.Forms.Padding(7, 0, 0, 0);
            this.fpnlSabado.Name = "fpnlSabado";
            this.fpnlSabado.Size = new System.Drawing.Size(116, 35);
            this.fpnlSabado.TabIndex = 0;
            // 
            // calendario
            // 
            this.calendario.DisplayMonthHeader = false;
            this.calendario.FirstDate = new System.DateTime(2012, 10, 30, 11, 41, 31, 507);
            this.calendario.FirstDayOfWeek = global::Gizmox.WebGUI.Forms.Day.Monday;
            this.calendario.HourFormat = global::Gizmox.WebGUI.Forms.ScheduleBoxHourFormat.Full;
            this.calendario.Location = new System.Drawing.Point(0, 0);
            this.calendario.Name = "calendario";
            this.calendario.Size = new System.Drawing.Size(955, 1030);
            this.calendario.TabIndex = 0;
            this.calendario.View = global::Gizmox.WebGUI.Forms.ScheduleBoxView.Week;
            this.calendario.WorkEndHour = 22;
            this.calendario.WorkStartHour = 8;
            this.calendario.EventClick += new global::Gizmox.WebGUI.Forms.ScheduleBox.ScheduleBoxEventHandler(this.calendario_EventClick);
            this.calendario.EventDoubleClick += new global::Gizmox.WebGUI.Forms.ScheduleBox.ScheduleBoxEventHandler(this.calendario_EventDoubleClick);
            this.calendario.MenuClick += new global::Gizmox.WebGUI.Forms.MenuEventHandler(this.calendario_MenuClick);
            this.cmCalendario.MenuItems.AddRange(new global::Gizmox.WebGUI.Forms.MenuItem[] {
            this.cmSource,
            this.cmDetalhes,
            this.cmEditar,
            this.cmEliminar,
            this.cmSourceTo});
            this.cmSource.Index = 0;
            this.cmSource.Text = "Cambio";
            this.cmDetalhes.Index = 1;
            this.cmDetalhes.Text = "Detalles";
            this.cmEditar.Index = 2;
            this.cmEditar.Text = "Editar";
            this.cmEliminar.Index = 3;
            this.cmEliminar.Text = "Eliminar";
            this.cmSourceTo.Index = 4;
            this.cmSourceTo.Text = "Cambio de...";
            // 
            // spnlCalendario
            // 
            this.spnlCalendario.Anchor = global::Gizmox.WebGUI.Forms.AnchorStyles.Top | global::Gizmox.WebGUI.Forms.AnchorStyles.Bottom | global::Gizmox.WebGUI.Forms.AnchorStyles.Left | global::Gizmox.WebGUI.Forms.AnchorStyles.Right;
            this.spnlCalendario.AutoScroll = true;
            this.spnlCalendario.Controls.Add(this.calendario);
            this.spnlCalendario.HorizontalScrollVisible = false;
            this.spnlCalendario.Location = new System.Drawing.Point(5, 60);
            this.spnlCalendario.Name = "spnlCalendario";
            this.spnlCalendario.Size = new System.Drawing.Size(841, 290);
            this.spnlCalendario.TabIndex = 2;
            this.spnlCalendario.VerticalScrollVisible = true;
            // 
            // cmDrop
            // 
            this.cmDrop.MenuItems.AddRange(new global::Gizmox.WebGUI.Forms.MenuItem[] {
            this.cmTarget});
            this.cmTarget.Index = 0;
            this.cmTarget.Text = "Cambio";
            // 
            // MenuHorario
            // 
            this.Controls.Add(this.fpnlHeader);
            this.Controls.Add(this.spnlCalendario);
            this.Controls.Add(this.pnlCabecalho);
            this.Size = new System.Drawing.Size(851, 357);
            this.pnlCabecalho.ResumeLayout(false);
            this.fpnlHeader.ResumeLayout(false);
            this.fpnlSegunda.ResumeLayout(false);
            this.fpnlTerca.ResumeLayout(false);
            this.fpnlQuarta.ResumeLayout(false);
            this.fpnlQuinta.ResumeLayout(false);
            this.fpnlSexta.ResumeLayout(false);
            this.fpnlSabado.ResumeLayout(false);
            this.spnlCalendario.ResumeLayout(false);
            this.Load += new System.EventHandler(this.MenuHorario_Load);
            this.Disposed += new System.EventHandler(this.MenuHorario_Disposed);
            this.ResumeLayout(false);
        }
        #endregion

        #endregion
        private Panel pnlCabecalho;
        /// <summary>
        /// Week-view ScheduleBox holding all events. Its Events collection is what swaps and
        /// CleanEvents walk.
        /// </summary>
        private ScheduleBox calendario;
        /// <summary>
        /// Scroll container for the calendar, moved by GoToWorkStartHour.
        /// </summary>
        private ScrollablePanel spnlCalendario;
        /// <summary>
        /// Holds the six day panels that SetHeaderWidth resizes.
        /// </summary>
        private FlowLayoutPanel fpnlHeader;
        /// <summary>
        /// Each per-day add button's Tag holds its day's DateTime, written by SetMonday.
        /// </summary>
        private Button btnAddEventoSegunda;
        private Button btnAddEventoTerca;
        private Button btnAddEventoQuarta;
        private Button btnAddEventoQuinta;
        private Button btnAddEventoSexta;
        private Button btnAddEventoSabado;       
        private Button btnWeekAfter;
        private Button btnWeekBefore;
        private Button btnWeekDel;
        private Button btnCopiar;
        private Button btnAdd;
        private Button btnTempos;
        private Label lblSegunda;
        private Label lblTerca;
        private Label lblQuarta;
        private Label lblQuinta;
        private Label lblSexta;
        private Label lblSabado;
        private Label lblTurma;
        /// <summary>
        /// Its Tag holds the format string for the week title, and SetMonday fills it with Monday
        /// and Saturday.
        /// </summary>
        private Label lblDatas;
        private FlowLayoutPanel fpnlSegunda;
        private FlowLayoutPanel fpnlTerca;
        private FlowLayoutPanel fpnlQuarta;
        private FlowLayoutPanel fpnlQuinta;
        private FlowLayoutPanel fpnlSexta;
        private FlowLayoutPanel fpnlSabado;        
        private MenuItem cmEditar;
        private MenuItem cmEliminar;
        private MenuItem cmTarget;
        /// <summary>
        /// The swap-start item. It is hidden unless AllowDragDrop has enabled swapping.
        /// </summary>
        private MenuItem cmSource;
        private MenuItem cmDetalhes;
        private MenuItem cmSourceTo;
        /// <summary>
        /// Default menu given to events by AddEvent outside read-only mode.
        /// </summary>
        private ContextMenu cmCalendario;
        /// <summary>
        /// Menu that Dragged gives to the non-source events. Its single item, cmTarget, is tagged
        /// Drop.
        /// </summary>
        private ContextMenu cmDrop;
        private ToolTip ToolTip1;
    }
}
