/*
 * Stand-in for the video capture driver (avicap32.dll) and the three window calls of user32
 * that AVICapControl makes. There is no camera here: it lists one driver at index 0, makes
 * capture window handles, connects them to driver 0 only and accepts the preview, scale, rate
 * and dialog messages and the callback registrations, which it never calls. The build compiles
 * this one source into libavicap32.so and links libuser32.so to it, so that Mono finds both
 * names and they share one table of windows.
 */
#include <stdint.h>
#include <stdio.h>

#define WM_CAP 0x400
#define MAX_WINDOWS 64

static struct { int hwnd; int connected; } windows[MAX_WINDOWS];
static int last_hwnd = 0x100;

static int find(int hwnd)
{
	for (int i = 0; i < MAX_WINDOWS; i++)
		if (hwnd != 0 && windows[i].hwnd == hwnd) return i;
	return -1;
}

int capGetDriverDescriptionA(short driver, char *name, int name_len, char *ver, int ver_len)
{
	if (driver != 0) return 0;
	snprintf(name, name_len, "Stand-in Capture Driver");
	snprintf(ver, ver_len, "Version 1.0");
	return 1;
}

int capCreateCaptureWindowA(const char *window_name, int style, int x, int y, int width,
	short height, int parent, int id)
{
	int i;
	for (i = 0; i < MAX_WINDOWS && windows[i].hwnd != 0; i++) ;
	if (i == MAX_WINDOWS) return 0;
	windows[i].hwnd = ++last_hwnd;
	windows[i].connected = 0;
	return windows[i].hwnd;
}

int SendMessageA(int hwnd, int msg, int wparam, intptr_t lparam)
{
	int i = find(hwnd);
	if (i < 0) return 0;
	switch (msg) {
	case WM_CAP + 10: /* driver connect */
		windows[i].connected = (wparam == 0);
		return windows[i].connected;
	case WM_CAP + 11: /* driver disconnect */
		if (!windows[i].connected) return 0;
		windows[i].connected = 0;
		return 1;
	case WM_CAP + 2: /* error callback */
	case WM_CAP + 3: /* status callback */
		return 1;
	case WM_CAP + 41: /* video format dialog */
	case WM_CAP + 42: /* video source dialog */
	case WM_CAP + 46: /* video compression dialog */
	case WM_CAP + 50: /* preview */
	case WM_CAP + 52: /* preview rate */
	case WM_CAP + 53: /* scale */
		return windows[i].connected;
	}
	return 0;
}

int SetWindowPos(int hwnd, int insert_after, int x, int y, int cx, int cy, int flags)
{
	return find(hwnd) >= 0;
}

int DestroyWindow(int hwnd)
{
	int i = find(hwnd);
	if (i < 0) return 0;
	windows[i].hwnd = 0;
	windows[i].connected = 0;
	return 1;
}
