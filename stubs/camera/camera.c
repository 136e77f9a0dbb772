/* Stand-in camera driver: avicap32.dll and the three user32 calls that keitai's
   camera code makes, as one native library for Mono on Linux (loaded as
   libavicap32.so and libuser32.so). It is not a device: it offers one driver
   and, while it is connected, puts a computed frame on the program's clipboard
   on WM_CAP_EDIT_COPY through Mono's embedding API (resolved from the running
   mono). With STANDIN_NO_CAMERA set, no camera is attached. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <mono/metadata/appdomain.h>
#include <mono/metadata/assembly.h>
#include <mono/metadata/debug-helpers.h>
#include <mono/metadata/object.h>

#define WM_CAP_DRIVER_CONNECT 0x40A
#define WM_CAP_DRIVER_DISCONNECT 0x40B
#define WM_CAP_EDIT_COPY 0x41E
#define FRAME_W 320
#define FRAME_H 240

static int frame_count, connected;

static int camera_attached(void)
{
    return getenv("STANDIN_NO_CAMERA") == NULL;
}

/* Mono copies the whole buffer back into the caller's string: pad it with spaces to the end */
static void copy_padded(char *buf, int size, const char *text)
{
    int i, n = (int)strlen(text);
    if (buf == NULL)
        return;
    for (i = 0; i < size; i++)
        buf[i] = i < n ? text[i] : ' ';
}

int capGetDriverDescriptionA(short index, char *name, int name_size, char *ver, int ver_size)
{
    if (index != 0 || !camera_attached())
        return 0;
    copy_padded(name, name_size, "Stand-in Camera");
    copy_padded(ver, ver_size, "1.0");
    return 1;
}

int capCreateCaptureWindowA(const char *name, int style, int x, int y, int w, short h, int parent, int id)
{
    return 0x7C00;
}

int SetWindowPos(int hwnd, int after, int x, int y, int cx, int cy, int flags)
{
    return 1;
}

int DestroyWindow(int hwnd)
{
    connected = 0;
    return 1;
}

/* a 24-bit BMP: colour bands that slide and a bar that moves with each frame */
static int make_frame(unsigned char *bmp)
{
    int row = FRAME_W * 3, size = 54 + row * FRAME_H, x, y;
    unsigned char *p = bmp + 54;
    memset(bmp, 0, 54);
    bmp[0] = 'B'; bmp[1] = 'M';
    memcpy(bmp + 2, &size, 4);
    bmp[10] = 54; bmp[14] = 40;
    bmp[18] = FRAME_W & 0xFF; bmp[19] = FRAME_W >> 8;
    bmp[22] = FRAME_H & 0xFF; bmp[23] = FRAME_H >> 8;
    bmp[26] = 1; bmp[28] = 24;
    frame_count++;
    for (y = 0; y < FRAME_H; y++)
        for (x = 0; x < FRAME_W; x++, p += 3) {
            int bar = ((x + frame_count * 16) % FRAME_W) < 24;
            p[0] = bar ? 255 : (unsigned char)(y + frame_count * 8);
            p[1] = bar ? 255 : (unsigned char)(x + frame_count * 4);
            p[2] = bar ? 255 : (unsigned char)(x + y);
        }
    return size;
}

static MonoImage *image_of(const char *name)
{
    MonoAssemblyName *an = mono_assembly_name_new(name);
    MonoAssembly *a = mono_assembly_loaded(an);
    mono_assembly_name_free(an);
    return a ? mono_assembly_get_image(a) : NULL;
}

static MonoObject *call(MonoImage *image, const char *desc, MonoObject *target, void **args)
{
    MonoMethodDesc *md = mono_method_desc_new(desc, 1);
    MonoMethod *m = mono_method_desc_search_in_image(md, image);
    MonoObject *exc = NULL, *result;
    mono_method_desc_free(md);
    if (m == NULL)
        return NULL;
    result = mono_runtime_invoke(m, target, args, &exc);
    return exc ? NULL : result;
}

static MonoObject *create(MonoImage *image, const char *space, const char *name, const char *ctor, void **args)
{
    MonoClass *klass = mono_class_from_name(image, space, name);
    MonoObject *obj;
    if (klass == NULL)
        return NULL;
    obj = mono_object_new(mono_domain_get(), klass);
    call(image, ctor, obj, args);
    return obj;
}

/* new Bitmap(new MemoryStream(frame)), wrapped in a DataObject for Clipboard.SetDataObject */
static void copy_frame_to_clipboard(void)
{
    static unsigned char bmp[54 + FRAME_W * 3 * FRAME_H];
    MonoImage *corlib = mono_get_corlib(), *drawing = image_of("System.Drawing"), *forms = image_of("System.Windows.Forms");
    MonoArray *bytes;
    MonoObject *stream, *bitmap, *data;
    int size = make_frame(bmp);
    void *args[2];
    if (drawing == NULL || forms == NULL)
        return;
    bytes = mono_array_new(mono_domain_get(), mono_get_byte_class(), size);
    memcpy(mono_array_addr_with_size(bytes, 1, 0), bmp, size);
    args[0] = bytes;
    stream = create(corlib, "System.IO", "MemoryStream", "System.IO.MemoryStream:.ctor(byte[])", args);
    args[0] = stream;
    bitmap = create(drawing, "System.Drawing", "Bitmap", "System.Drawing.Bitmap:.ctor(System.IO.Stream)", args);
    args[0] = bitmap;
    data = create(forms, "System.Windows.Forms", "DataObject", "System.Windows.Forms.DataObject:.ctor(object)", args);
    args[0] = mono_string_new(mono_domain_get(), "bitmap");
    args[1] = bitmap;
    call(forms, "System.Windows.Forms.DataObject:SetData(string,object)", data, args);
    args[0] = data;
    call(forms, "System.Windows.Forms.Clipboard:SetDataObject(object)", NULL, args);
}

int SendMessageA(int hwnd, int msg, int wparam, int lparam)
{
    if (msg == WM_CAP_DRIVER_CONNECT)
        return connected = wparam == 0 && camera_attached();
    if (msg == WM_CAP_DRIVER_DISCONNECT)
        connected = 0;
    if (msg == WM_CAP_EDIT_COPY && connected)
        copy_frame_to_clipboard();
    return 1;
}
