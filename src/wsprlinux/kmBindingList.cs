/*
 * Extends BindingList so that kmAdd appends a whole sequence while per-item ListChanged events are
 * held back. It then raises a single Reset, so bound controls redraw once instead of once per
 * item.
 */
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;

namespace wsprlinux
{
    public class kmBindingList<T> : BindingList<T>
    {
        private bool supressnotify = false;

        protected override void OnListChanged(ListChangedEventArgs e)
        {
            if (!supressnotify)
                base.OnListChanged(e);
        }

        public void kmAdd(IEnumerable<T> list)
        {
            supressnotify = true;
            foreach (T x in list) Add(x);
            supressnotify = false;
            OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, 0));
        }
    }
}
