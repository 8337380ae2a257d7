// Example host for the map library (005) on the osmc stand-in: a Form with a TrackViewMap and its
// message list, fed a handful of GPRS packets. Usage: mono MapExample.exe [tile cache folder]
using System;
using System.Drawing;
using System.Windows.Forms;
using SyraVik.map;

static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        var map = new TrackViewMap(args.Length > 0 ? args[0] : TrackViewMap.FileCacheRegistry, 100) { Dock = DockStyle.Fill, Zoom = 16 };
        var packets = map.TrackLayer.mesages;
        // One packet a minute from 15.03.24 12:30:00 UTC (BCD day, month, year, hour, minute, second).
        for (int i = 0; i < 6; i++)
            packets.AddItem(0, 0x15, 0x03, 0x24, 0x12, (byte)(0x30 + i), 0x00, 0, 55.75f + i * 0.0004f, 37.61f + i * 0.0006f, 0, 0, 45, 0, 0, 0, 0, 0);
        map.CenterLat = (packets.latmin + packets.latmax) / 2;
        map.CenterLon = (packets.lonmin + packets.lonmax) / 2;
        var list = new MessagesListView(map) { Dock = DockStyle.Bottom, Height = 150, VirtualListSize = packets.count() };
        var form = new Form { Text = "MapExample", ClientSize = new Size(800, 600) };
        map.MessageClick += dt => Console.WriteLine(form.Text = "Packet " + dt.ToString("yyyy-MM-dd HH:mm:ss"));
        form.Controls.Add(map);
        form.Controls.Add(list);
        Application.Run(form);
    }
}
