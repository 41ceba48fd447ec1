/*
 * Stand-in for the document camera: this machine has no webcam and no GCI.dll.
 *
 * One shared library that serves twice:
 *  - as GCI.dll / GCI32.dll for the scan program's DllImport (mapped in its app.config):
 *    CameraInfo() writes CameraInfo.dat in the working folder listing one camera;
 *  - loaded with LD_PRELOAD, as the V4L2 camera /dev/video0 that OpenCV opens: the open, ioctl,
 *    mmap, munmap, select, poll and close calls on that device are answered here, every other
 *    call goes on to libc.
 * Its frames are MJPG: the bytes of the JPEG picture that STUB_CAMERA_JPEG names, at its own size.
 * When that file is replaced by a picture of the same size, the next frame shows the new one.
 *
 * Under Mono every native library is loaded RTLD_GLOBAL, and the WinForms program has loaded
 * libgdiplus with the system's libjpeg (v62) before OpenCV, so OpenCV's JPEG calls would bind to
 * that libjpeg instead of OpenCV's own (v70) and decode black frames. CameraInfo(), which the scan
 * program calls before it first uses OpenCV, therefore loads OpenCV first through
 * libgcicamera-opencv.so (built beside this library, needing this library and then
 * libOpenCvSharpExtern.so) with RTLD_DEEPBIND: OpenCV then binds to its own JPEG code and still
 * to this camera before libc.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <linux/videodev2.h>
#include <poll.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/mman.h>
#include <sys/select.h>
#include <sys/stat.h>
#include <sys/syscall.h>
#include <unistd.h>

#define DEVICE "/dev/video0"
#define CAMERA_NAME "Stand-in Document Camera"
#define MAX_BUFFERS 8

static int cam_fd = -1;
static unsigned char *jpeg;
static size_t jpeg_size;
static struct timespec jpeg_time;
static int width, height;
static unsigned int buffer_size;
static unsigned int buffer_count;
static void *buffers[MAX_BUFFERS];
static int queued[MAX_BUFFERS];
static unsigned int sequence;
static int streaming;

/* Reads the picture that STUB_CAMERA_JPEG names and its size from the JPEG's SOF marker. */
static int load_picture(void)
{
    if (jpeg) return 0;
    const char *path = getenv("STUB_CAMERA_JPEG");
    if (!path || !*path) return -1;
    FILE *f = fopen(path, "rb");
    if (!f) return -1;
    struct stat st;
    if (fstat(fileno(f), &st) == 0) jpeg_time = st.st_mtim;
    fseek(f, 0, SEEK_END);
    long size = ftell(f);
    fseek(f, 0, SEEK_SET);
    unsigned char *data = malloc(size > 0 ? size : 1);
    if (size < 4 || fread(data, 1, size, f) != (size_t)size) { fclose(f); free(data); return -1; }
    fclose(f);
    for (long i = 2; i + 9 < size;) {
        if (data[i] != 0xFF) return free(data), -1;
        unsigned char marker = data[i + 1];
        int length = (data[i + 2] << 8) | data[i + 3];
        if (marker >= 0xC0 && marker <= 0xCF && marker != 0xC4 && marker != 0xC8 && marker != 0xCC) {
            height = (data[i + 5] << 8) | data[i + 6];
            width = (data[i + 7] << 8) | data[i + 8];
            jpeg = data;
            jpeg_size = size;
            buffer_size = (unsigned int)(size > width * height * 2 ? size : width * height * 2);
            return 0;
        }
        i += 2 + length;
    }
    free(data);
    return -1;
}

static void load_opencv_deepbound(void)
{
    static int done;
    Dl_info info;
    char path[4096];
    if (done || !dladdr((void *)load_opencv_deepbound, &info) || !info.dli_fname) return;
    done = 1;
    const char *slash = strrchr(info.dli_fname, '/');
    int dir = slash ? (int)(slash - info.dli_fname) : 1;
    snprintf(path, sizeof path, "%.*s/libgcicamera-opencv.so", dir, slash ? info.dli_fname : ".");
    dlopen(path, RTLD_LAZY | RTLD_DEEPBIND);
}

/* GCI.dll: 3 when no camera is connected, otherwise 0 with CameraInfo.dat written. */
int CameraInfo(void)
{
    load_opencv_deepbound();
    if (load_picture() != 0) return 3;
    FILE *f = fopen("CameraInfo.dat", "wb");
    if (!f) return 1;
    fprintf(f, "%s\r\n%d/%d|30\r\n", CAMERA_NAME, width, height);
    fclose(f);
    return 0;
}

/* Takes up a changed picture file of the same size; the old picture stays when the new one can't be read. */
static void follow_picture(void)
{
    struct stat st;
    const char *path = getenv("STUB_CAMERA_JPEG");
    if (!jpeg || !path || stat(path, &st) != 0 ||
        (st.st_mtim.tv_sec == jpeg_time.tv_sec && st.st_mtim.tv_nsec == jpeg_time.tv_nsec)) return;
    unsigned char *old = jpeg;
    size_t old_size = jpeg_size;
    int old_width = width, old_height = height;
    unsigned int old_buffer_size = buffer_size;
    jpeg = NULL;
    if (load_picture() == 0 && width == old_width && height == old_height && buffer_size == old_buffer_size) {
        free(old);
        return;
    }
    free(jpeg);
    jpeg = old, jpeg_size = old_size, width = old_width, height = old_height, buffer_size = old_buffer_size;
}

#define REAL(name) static __typeof__(name) *real_##name; if (!real_##name) real_##name = dlsym(RTLD_NEXT, #name)

static int open_device(const char *path, int flags, mode_t mode, int *handled)
{
    *handled = path && strcmp(path, DEVICE) == 0;
    if (!*handled) return 0;
    if (load_picture() != 0) { errno = ENOENT; return -1; }
    if (cam_fd >= 0) { errno = EBUSY; return -1; }
    cam_fd = (int)syscall(SYS_openat, AT_FDCWD, "/dev/null", O_RDWR);
    sequence = 0;
    streaming = 0;
    (void)flags; (void)mode;
    return cam_fd;
}

int open(const char *path, int flags, ...)
{
    va_list ap; va_start(ap, flags); mode_t mode = va_arg(ap, mode_t); va_end(ap);
    int handled, fd = open_device(path, flags, mode, &handled);
    if (handled) return fd;
    return (int)syscall(SYS_openat, AT_FDCWD, path, flags, mode);
}

int open64(const char *path, int flags, ...)
{
    va_list ap; va_start(ap, flags); mode_t mode = va_arg(ap, mode_t); va_end(ap);
    int handled, fd = open_device(path, flags, mode, &handled);
    if (handled) return fd;
    return (int)syscall(SYS_openat, AT_FDCWD, path, flags | O_LARGEFILE, mode);
}

int close(int fd)
{
    REAL(close);
    if (fd >= 0 && fd == cam_fd) {
        for (unsigned int i = 0; i < buffer_count; i++) free(buffers[i]), buffers[i] = NULL;
        buffer_count = 0;
        cam_fd = -1;
    }
    return real_close(fd);
}

static void fill_format(struct v4l2_format *fmt)
{
    memset(&fmt->fmt.pix, 0, sizeof fmt->fmt.pix);
    fmt->type = V4L2_BUF_TYPE_VIDEO_CAPTURE;
    fmt->fmt.pix.width = width;
    fmt->fmt.pix.height = height;
    fmt->fmt.pix.pixelformat = V4L2_PIX_FMT_MJPEG;
    fmt->fmt.pix.field = V4L2_FIELD_NONE;
    fmt->fmt.pix.sizeimage = buffer_size;
    fmt->fmt.pix.colorspace = V4L2_COLORSPACE_SRGB;
}

static void fill_buffer(struct v4l2_buffer *buf, unsigned int index)
{
    buf->index = index;
    buf->type = V4L2_BUF_TYPE_VIDEO_CAPTURE;
    buf->memory = V4L2_MEMORY_MMAP;
    buf->length = buffer_size;
    buf->m.offset = index * buffer_size;
    buf->field = V4L2_FIELD_NONE;
    buf->flags = V4L2_BUF_FLAG_MAPPED | (queued[index] ? V4L2_BUF_FLAG_QUEUED : 0);
}

static int camera_ioctl(unsigned long request, void *arg)
{
    switch (request) {
    case VIDIOC_QUERYCAP: {
        struct v4l2_capability *cap = arg;
        memset(cap, 0, sizeof *cap);
        strcpy((char *)cap->driver, "stubcam");
        strcpy((char *)cap->card, CAMERA_NAME);
        strcpy((char *)cap->bus_info, "stub:0");
        cap->version = 0x050a00;
        cap->device_caps = V4L2_CAP_VIDEO_CAPTURE | V4L2_CAP_STREAMING;
        cap->capabilities = cap->device_caps | V4L2_CAP_DEVICE_CAPS;
        return 0;
    }
    case VIDIOC_G_INPUT: *(int *)arg = 0; return 0;
    case VIDIOC_S_INPUT: if (*(int *)arg == 0) return 0; break;
    case VIDIOC_ENUMINPUT: {
        struct v4l2_input *input = arg;
        if (input->index != 0) break;
        memset(input, 0, sizeof *input);
        strcpy((char *)input->name, "Camera");
        input->type = V4L2_INPUT_TYPE_CAMERA;
        return 0;
    }
    case VIDIOC_G_FMT: case VIDIOC_S_FMT: case VIDIOC_TRY_FMT: {
        struct v4l2_format *fmt = arg;
        if (fmt->type != V4L2_BUF_TYPE_VIDEO_CAPTURE) break;
        fill_format(fmt); /* the picture's own size and MJPG are all this camera has */
        return 0;
    }
    case VIDIOC_G_PARM: case VIDIOC_S_PARM: {
        struct v4l2_streamparm *parm = arg;
        if (parm->type != V4L2_BUF_TYPE_VIDEO_CAPTURE) break;
        memset(&parm->parm, 0, sizeof parm->parm);
        parm->parm.capture.capability = V4L2_CAP_TIMEPERFRAME;
        parm->parm.capture.timeperframe.numerator = 1;
        parm->parm.capture.timeperframe.denominator = 30;
        return 0;
    }
    case VIDIOC_REQBUFS: {
        struct v4l2_requestbuffers *req = arg;
        if (req->memory != V4L2_MEMORY_MMAP || streaming) break;
        for (unsigned int i = 0; i < buffer_count; i++) free(buffers[i]), buffers[i] = NULL;
        buffer_count = req->count > MAX_BUFFERS ? MAX_BUFFERS : req->count;
        for (unsigned int i = 0; i < buffer_count; i++) {
            buffers[i] = calloc(1, buffer_size);
            queued[i] = 0;
        }
        req->count = buffer_count;
        return 0;
    }
    case VIDIOC_QUERYBUF: case VIDIOC_QBUF: {
        struct v4l2_buffer *buf = arg;
        if (buf->index >= buffer_count) break;
        if (request == VIDIOC_QBUF) queued[buf->index] = 1;
        fill_buffer(buf, buf->index);
        return 0;
    }
    case VIDIOC_DQBUF: {
        struct v4l2_buffer *buf = arg;
        follow_picture();
        for (unsigned int i = 0; i < buffer_count; i++) {
            if (!queued[i]) continue;
            queued[i] = 0;
            memcpy(buffers[i], jpeg, jpeg_size);
            fill_buffer(buf, i);
            buf->bytesused = (unsigned int)jpeg_size;
            buf->sequence = sequence++;
            syscall(SYS_gettimeofday, &buf->timestamp, NULL);
            return 0;
        }
        errno = EAGAIN;
        return -1;
    }
    case VIDIOC_STREAMON: streaming = 1; return 0;
    case VIDIOC_STREAMOFF:
        streaming = 0;
        for (unsigned int i = 0; i < buffer_count; i++) queued[i] = 0;
        return 0;
    }
    errno = EINVAL;
    return -1;
}

int ioctl(int fd, unsigned long request, ...)
{
    va_list ap; va_start(ap, request); void *arg = va_arg(ap, void *); va_end(ap);
    if (fd >= 0 && fd == cam_fd) return camera_ioctl(request, arg);
    return (int)syscall(SYS_ioctl, fd, request, arg);
}

void *mmap(void *addr, size_t length, int prot, int flags, int fd, off_t offset)
{
    if (fd >= 0 && fd == cam_fd) {
        unsigned int index = buffer_size ? (unsigned int)(offset / buffer_size) : 0;
        if (index < buffer_count && length <= buffer_size) return buffers[index];
        errno = EINVAL;
        return MAP_FAILED;
    }
    return (void *)syscall(SYS_mmap, addr, length, prot, flags, fd, offset);
}

void *mmap64(void *addr, size_t length, int prot, int flags, int fd, off_t offset)
{
    return mmap(addr, length, prot, flags, fd, offset);
}

int munmap(void *addr, size_t length)
{
    for (unsigned int i = 0; i < buffer_count; i++)
        if (addr == buffers[i]) return 0; /* freed with the buffers */
    return (int)syscall(SYS_munmap, addr, length);
}

/* A queued buffer is always ready: the camera answers at once. */
int select(int nfds, fd_set *readfds, fd_set *writefds, fd_set *exceptfds, struct timeval *timeout)
{
    REAL(select);
    if (cam_fd >= 0 && cam_fd < nfds && readfds && FD_ISSET(cam_fd, readfds)) {
        FD_ZERO(readfds);
        FD_SET(cam_fd, readfds);
        if (writefds) FD_ZERO(writefds);
        if (exceptfds) FD_ZERO(exceptfds);
        return 1;
    }
    return real_select(nfds, readfds, writefds, exceptfds, timeout);
}

int poll(struct pollfd *fds, nfds_t nfds, int timeout)
{
    REAL(poll);
    for (nfds_t i = 0; cam_fd >= 0 && i < nfds; i++) {
        if (fds[i].fd != cam_fd) continue;
        for (nfds_t j = 0; j < nfds; j++) fds[j].revents = 0;
        fds[i].revents = fds[i].events & (POLLIN | POLLRDNORM);
        return 1;
    }
    return real_poll(fds, nfds, timeout);
}
